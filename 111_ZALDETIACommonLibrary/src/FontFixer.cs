// FontFixer, taken from clsMultilevelBomControl.Classes.20191206.cs (left out of the build as a repeat of 004's BOM dialogs); only that file held it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
   #region FontFixer
   public static class FontFixer
   {
      //
      // This is the list of fonts that should be replaced
      //
      static readonly List<string> FontReplaceList = new List<string>( new[] { "Microsoft Sans Serif", "Tahoma" } );

      //
      // This is the new default font - the system message box font
      //
      private static Font m_fDefaultFont;
      private static bool m_bCanFixFonts;

      static FontFixer()
      {
         //
         // If you are pre-win9X or NT3X there are no message box fonts
         //
         if (Environment.OSVersion.Platform == PlatformID.Win32Windows)
         {
            m_bCanFixFonts = false;
            return;
         }

         //
         // If you are pre-WinXP there are no message box fonts
         //
         if (Environment.OSVersion.Version.Major < 5)
         {
            m_bCanFixFonts = false;
            return;
         }

         //
         // Win XP is version 5.1
         //
         if (Environment.OSVersion.Version.Major < 6)
         {
            m_bCanFixFonts = true;
            //
            // On XP, we get the message box font from the system.
            //
            m_fDefaultFont = SystemFonts.MessageBoxFont;
            return;
         }

         m_bCanFixFonts = true;

         //
         // On Vista+ Microsoft give us a new font, so we use this.
         //
         m_fDefaultFont = SystemFonts.MessageBoxFont;
      }

      public static void Fix(Control control)
      {
         // When fonts cannot be fixed this returns before recursing, so no child control is
         // touched either.
         if (!m_bCanFixFonts) { return; }

         // The match is exact and case-sensitive on the family name, so only the two names in
         // FontReplaceList are replaced.
         if (FontReplaceList.IndexOf(control.Font.Name) > -1)
         {
            //
            // A font needs replacing. Some fonts we
            // want to keep their size - so a label that used
            // bold 12 point Microsoft Sans Serif will become
            // bold 12 point MessageBoxFont/
            //

            bool fontSizeIs8Or9Pt = true;
            bool fontHasNoMods = true;

            //
            // Check if the font is one of the "weird" types. If it is,
            // we ignore the 8/9 point font rules.
            //
            if (control.Font.Size <= 8f || control.Font.Size >= 9f) { fontSizeIs8Or9Pt = false; }
            if (control.Font.Italic || control.Font.Strikeout || 
                control.Font.Underline || control.Font.Bold ) { fontHasNoMods = false; }

            //
            // If this is not one of our special cases, use the
            // default definition and return.
            //
            if (fontSizeIs8Or9Pt && fontHasNoMods)
            {
               // The shared default font instance is assigned as is, so every plain control takes
               // the message box font's size as well as its family.
               control.Font = m_fDefaultFont;
            }
            else
            {
               //
               // One of our special cases - break it apart depending
               // on our rules.
               //
               FontStyle fontStyle = FontStyle.Regular; // Assume no style

               //
               // If it's not an italic/strikeout etc, keep it.
               //
               if (fontHasNoMods == false)
               {
                  if (control.Font.Italic) { fontStyle |= FontStyle.Italic; }
                  if (control.Font.Strikeout) { fontStyle |= FontStyle.Strikeout; }
                  if (control.Font.Underline) { fontStyle |= FontStyle.Underline; }
                  if (control.Font.Bold) { fontStyle |= FontStyle.Bold; }
               }

               //
               // If it's not an 8/9 point font, keep it.
               //
               float fontSize = m_fDefaultFont.SizeInPoints;
               if (fontSizeIs8Or9Pt == false) { fontSize = control.Font.SizeInPoints; }

               // For example, 12 point bold Tahoma becomes 12 point bold in the message box font
               // family. 8.25 point bold becomes bold at the message box font's own size.
               Font newFont = new Font(m_fDefaultFont.Name, fontSize, fontStyle, GraphicsUnit.Point);

               control.Font = newFont;
            }            
         }

         //
         // Recursively call us to fix the fonts for controls on controls
         // e.g. a panel containing another panel, or a group box containing
         // controls.
         //
         foreach (Control c in control.Controls)
         {
            Fix(c);
         }
      }

      public static void Fix(Form form)
      {
         if (!m_bCanFixFonts) { return; }

         // Only the child controls are fixed; the form's own Font property is left as it is.
         foreach (Control c in form.Controls)
         {
            Fix(c);
         }
      }
   }
   #endregion
}
