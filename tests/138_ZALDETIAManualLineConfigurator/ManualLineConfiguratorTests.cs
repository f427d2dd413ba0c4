using System;
using System.Data.SQLite;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Reflection.Emit;
using System.Threading;
using WeltaRia;
using Xunit;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class ManualLineConfiguratorTests
    {
        // The quote copies a manual line: the configurator call loads the manual line configurator by its settings entry,
        // in its own domain, and hands back the copy, whose bill of materials points at the copy's line item.
        [Fact]
        public void CopyingAManualLine_LoadsTheConfiguratorByItsEntry_AndGivesTheLineBack()
        {
            using (var settings = new LineConfiguratorSettings(new Guid("5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1102")))
            {
                clsLineItemMaster line = settings.Line("Delivery charge");
                clsLineItem item = new clsLineItem();
                line.AddLineItem(item);
                line.UnitConfiguration = "<ManualLine><LineItemBOMs><BOM ID=\"" + Guid.NewGuid() + "\" /></LineItemBOMs></ManualLine>";
                line.NumberLocked = true;
                var copy = new CallConfiguratorCopyParams { LineItemMaster = line, UseThreadedDialog = false };

                Assert.True(settings.Call.UpdateLIMForCopy(copy), copy.ErrorMessage);
                Assert.Equal("Delivery charge", copy.LineItemMaster.Description);
                Assert.Contains("ID=\"" + item.LineItemID + "\"", copy.LineItemMaster.UnitConfiguration);
                Assert.False(copy.LineItemMaster.NumberLocked);
            }
        }

        // A dealer adds a manual line: the configurator call loads the manual line configurator by its entry, its window
        // offers the line types of the local database beside the program, and the line the user makes, of the chosen type,
        // comes back for the quote (the configurator call hands no line of its own back to it to update). The configurator
        // finds the programming points in the program's folder (Application.StartupPath), so the line is made in a process
        // started from there, as the program is.
        [Fact]
        public void ANewManualLine_OfALineTypeOfTheLocalDatabase_ComesBackForTheQuote()
        {
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            AssemblyBuilder program = AppDomain.CurrentDomain.DefineDynamicAssembly(new AssemblyName("NewManualLine"), AssemblyBuilderAccess.Save, folder);
            TypeBuilder type = program.DefineDynamicModule("NewManualLine", "NewManualLine.exe").DefineType("Program");
            MethodBuilder main = type.DefineMethod("Main", MethodAttributes.Public | MethodAttributes.Static, typeof(void), Type.EmptyTypes);
            main.GetILGenerator().Emit(OpCodes.Call, typeof(ManualLineConfiguratorTests).GetMethod(nameof(MakeANewManualLine)));
            main.GetILGenerator().Emit(OpCodes.Ret);
            type.CreateType();
            program.SetEntryPoint(main);
            program.Save("NewManualLine.exe");
            var start = new ProcessStartInfo("mono", "NewManualLine.exe") { WorkingDirectory = folder, UseShellExecute = false, RedirectStandardOutput = true };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process run = Process.Start(start))
            {
                if (!run.WaitForExit(120000))
                    run.Kill();
                Assert.Equal("True|Oak trim kit|2|7|Trim", run.StandardOutput.ReadToEnd().Trim());
            }
        }

        public static void MakeANewManualLine()
        {
            string database = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "centerpoint.db3");
            using (var settings = new LineConfiguratorSettings(new Guid("5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1102")))
            {
                try
                {
                    // The client's local database, made from its schema, with a line type of the user's.
                    File.Delete(database);
                    var local = new ZALDETIA.LocalDataAccess.clsDataAccess(default(ZALDETIA.CommonLibrary.ClientTaxCodeLocations),
                        AppDomain.CurrentDomain.BaseDirectory, default(ZALDETIA.CommonLibrary.Brands.BrandFilterType), null);
                    local.Initialize(database);
                    local.Dispose();
                    using (var connection = new SQLiteConnection("Data Source=" + database))
                    {
                        connection.Open();
                        SQLiteCommand insert = connection.CreateCommand();
                        insert.CommandText = "INSERT INTO CustomLineTypes (ID, Name, AllowNegative) VALUES (@id, @name, 0)";
                        insert.Parameters.AddWithValue("@id", 7);
                        insert.Parameters.AddWithValue("@name", "Trim");
                        insert.ExecuteNonQuery();
                    }
                    // The user, on the display: quantity, description, the first line type, OK.
                    new Thread(() =>
                    {
                        string window = Xdotool("search --sync --name \"^Manual line item$\"").Split('\n')[0];
                        Xdotool("mousemove --window " + window + " 160 22 click 1 key End shift+Home type 2");
                        Xdotool("mousemove --window " + window + " 200 48 click 1 type \"Oak trim kit\"");
                        Xdotool("mousemove --window " + window + " 160 222 click 1 key Tab Down");
                        Xdotool("mousemove --window " + window + " 400 450 click 1");
                    }) { IsBackground = true }.Start();
                    var line = new CallConfiguratorNewParams { LineItemMaster = settings.Line(string.Empty) };
                    bool made = settings.Call.NewLineItemMasterSingle(line);
                    var item = (clsLineItem)line.LineItemMaster.LineItems[0];
                    Console.WriteLine(string.Join("|", made, line.LineItemMaster.Description, line.LineItemMaster.Quantity, item.CustomLineType, item.CatalogItemType));
                }
                finally
                {
                    File.Delete(database);
                }
            }
        }

        private static string Xdotool(string arguments)
        {
            LoginToMainWindowTests.Run("timeout", "120 xdotool " + arguments, out string output);
            Thread.Sleep(500);
            return output;
        }
    }
}
