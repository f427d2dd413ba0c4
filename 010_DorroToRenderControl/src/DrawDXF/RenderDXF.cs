/*
 * Converts between the renderer's prime containers (lines, arcs, text and regions grouped into
 * named layers) and DXF text, in both directions. For export, DrawPrimesDXF writes an optional
 * header, a TABLES/LAYER section and an ENTITIES section by asking each visible prime to write
 * itself, and DrawVdDXF hands the same data to an assembly loaded at run time. For import, the
 * RenderDXFDrawing overloads read the file into group-code/value pairs, and ParseLayersAndEntities
 * builds one LayerContainer per DXF layer and converts each entity into a prime. Patterned hatches
 * are expanded into dash lines by stepping parallel lines across the boundary and clipping them at
 * its edges. ParseToLayers then splits glass layers into closed pieces by chaining primes end to
 * end, and it shares the corners array with ComparePrime while doing so.
 */
using System;
using System.Drawing;
using System.Text;
using DorroTo.RenderControl.Primes;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using DorroTo.RenderControl.DrawDXF.Autocad;
using System.Linq;
using System.Globalization;

namespace DorroTo.RenderControl.DrawDXF;

/// <summary>
/// Holds the list of containers to export, the export switches, and the corners array used while
/// glass pieces are assembled on import. Every method is virtual or protected, so subclasses can
/// replace single steps such as the header, the layer table or the conversion of one entity.
/// </summary>
public class RenderDXF
{
    /// <summary>
    /// Absolute tolerance for the hatch geometry: two points within 0.0001 in both X and Y count as
    /// the same intersection, a cross-product denominator below it counts as parallel, and the
    /// segment parameters t and u may stray outside [0,1] by this much.
    /// </summary>
    protected const float m_fLineTolerance = 0.0001f;

    /// <summary>
    /// The PrimeContainer list that both export paths read. While it is null, DrawPrimesDXF returns
    /// a message string instead of DXF and DrawVdDXF returns false.
    /// </summary>
    protected ArrayList oAL;
    #region const Headers and Ends
    /// <summary>
    /// A short HEADER section in the usual layout, with each right-aligned group code on one line
    /// and its value on the next. It sets the $INSUNITS, $DIMAUNIT and $EXTNAMES header variables.
    /// </summary>
    protected const string DXF_HEADER = "  0\nSECTION\n  2\nHEADER\n  9\n$INSUNITS\n 70\n1\n  9\n$DIMAUNIT\n 70\n3\n  9\n$EXTNAMES\n290\n     1\n  0\nENDSEC\n";


    /// <summary>
    /// A full HEADER plus CLASSES section in which every code and value line is wrapped in tab
    /// characters. The readers in this class trim each line before parsing, so those tabs would be
    /// stripped if this text were read back.
    /// </summary>
    protected const string DXF_HEADER1 = "\t0\t\n\tSECTION\t\n\t2\t\n\tHEADER\t\n\t9\t\n\t$ACADVER\t\n\t1\t\n\tAC1015\t\n\t9\t\n\t$ACADMAINTVER\t\n\t70\t\n\t20\t\n\t9\t\n\t$DWGCODEPAGE\t\n\t3\t\n\tANSI_1252\t\n\t9\t\n\t$INSBASE\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$EXTMIN\t\n\t10\t\n\t2.663232329\t\n\t20\t\n\t-0.884636411\t\n\t30\t\n\t0\t\n\t9\t\n\t$EXTMAX\t\n\t10\t\n\t13.64245044\t\n\t20\t\n\t7.080058543\t\n\t30\t\n\t0\t\n\t9\t\n\t$LIMMIN\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t9\t\n\t$LIMMAX\t\n\t10\t\n\t12\t\n\t20\t\n\t9\t\n\t9\t\n\t$ORTHOMODE\t\n\t70\t\n\t0\t\n\t9\t\n\t$REGENMODE\t\n\t70\t\n\t1\t\n\t9\t\n\t$FILLMODE\t\n\t70\t\n\t1\t\n\t9\t\n\t$QTEXTMODE\t\n\t70\t\n\t0\t\n\t9\t\n\t$MIRRTEXT\t\n\t70\t\n\t0\t\n\t9\t\n\t$LTSCALE\t\n\t40\t\n\t1\t\n\t9\t\n\t$ATTMODE\t\n\t70\t\n\t1\t\n\t9\t\n\t$TEXTSIZE\t\n\t40\t\n\t0.2\t\n\t9\t\n\t$TRACEWID\t\n\t40\t\n\t0.05\t\n\t9\t\n\t$TEXTSTYLE\t\n\t7\t\n\tStandard\t\n\t9\t\n\t$CLAYER\t\n\t8\t\n\tcaming single  mo mo\t\n\t9\t\n\t$CELTYPE\t\n\t6\t\n\tContinuous\t\n\t9\t\n\t$CECOLOR\t\n\t62\t\n\t256\t\n\t9\t\n\t$CELTSCALE\t\n\t40\t\n\t1\t\n\t9\t\n\t$DISPSILH\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMSCALE\t\n\t40\t\n\t1\t\n\t9\t\n\t$DIMASZ\t\n\t40\t\n\t0.18\t\n\t9\t\n\t$DIMEXO\t\n\t40\t\n\t0.0625\t\n\t9\t\n\t$DIMDLI\t\n\t40\t\n\t0.38\t\n\t9\t\n\t$DIMRND\t\n\t40\t\n\t0\t\n\t9\t\n\t$DIMDLE\t\n\t40\t\n\t0\t\n\t9\t\n\t$DIMEXE\t\n\t40\t\n\t0.18\t\n\t9\t\n\t$DIMTP\t\n\t40\t\n\t0\t\n\t9\t\n\t$DIMTM\t\n\t40\t\n\t0\t\n\t9\t\n\t$DIMTXT\t\n\t40\t\n\t0.18\t\n\t9\t\n\t$DIMCEN\t\n\t40\t\n\t0.09\t\n\t9\t\n\t$DIMTSZ\t\n\t40\t\n\t0\t\n\t9\t\n\t$DIMTOL\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMLIM\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMTIH\t\n\t70\t\n\t1\t\n\t9\t\n\t$DIMTOH\t\n\t70\t\n\t1\t\n\t9\t\n\t$DIMSE1\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMSE2\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMTAD\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMZIN\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMBLK\t\n\t1\t\n\t\t\n\t9\t\n\t$DIMASO\t\n\t70\t\n\t1\t\n\t9\t\n\t$DIMSHO\t\n\t70\t\n\t1\t\n\t9\t\n\t$DIMPOST\t\n\t1\t\n\t\t\n\t9\t\n\t$DIMAPOST\t\n\t1\t\n\t\t\n\t9\t\n\t$DIMALT\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMALTD\t\n\t70\t\n\t2\t\n\t9\t\n\t$DIMALTF\t\n\t40\t\n\t25.4\t\n\t9\t\n\t$DIMLFAC\t\n\t40\t\n\t1\t\n\t9\t\n\t$DIMTOFL\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMTVP\t\n\t40\t\n\t0\t\n\t9\t\n\t$DIMTIX\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMSOXD\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMSAH\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMBLK1\t\n\t1\t\n\t\t\n\t9\t\n\t$DIMBLK2\t\n\t1\t\n\t\t\n\t9\t\n\t$DIMSTYLE\t\n\t2\t\n\tStandard\t\n\t9\t\n\t$DIMCLRD\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMCLRE\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMCLRT\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMTFAC\t\n\t40\t\n\t1\t\n\t9\t\n\t$DIMGAP\t\n\t40\t\n\t0.09\t\n\t9\t\n\t$DIMJUST\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMSD1\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMSD2\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMTOLJ\t\n\t70\t\n\t1\t\n\t9\t\n\t$DIMTZIN\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMALTZ\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMALTTZ\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMUPT\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMDEC\t\n\t70\t\n\t4\t\n\t9\t\n\t$DIMTDEC\t\n\t70\t\n\t4\t\n\t9\t\n\t$DIMALTU\t\n\t70\t\n\t2\t\n\t9\t\n\t$DIMALTTD\t\n\t70\t\n\t2\t\n\t9\t\n\t$DIMTXSTY\t\n\t7\t\n\tStandard\t\n\t9\t\n\t$DIMAUNIT\t\n\t70\t\n\t3\t\n\t9\t\n\t$DIMADEC\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMALTRND\t\n\t40\t\n\t0\t\n\t9\t\n\t$DIMAZIN\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMDSEP\t\n\t70\t\n\t46\t\n\t9\t\n\t$DIMATFIT\t\n\t70\t\n\t3\t\n\t9\t\n\t$DIMFRAC\t\n\t70\t\n\t0\t\n\t9\t\n\t$DIMLDRBLK\t\n\t1\t\n\t\t\n\t9\t\n\t$DIMLUNIT\t\n\t70\t\n\t2\t\n\t9\t\n\t$DIMLWD\t\n\t70\t\n\t-2\t\n\t9\t\n\t$DIMLWE\t\n\t70\t\n\t-2\t\n\t9\t\n\t$DIMTMOVE\t\n\t70\t\n\t0\t\n\t9\t\n\t$LUNITS\t\n\t70\t\n\t2\t\n\t9\t\n\t$LUPREC\t\n\t70\t\n\t4\t\n\t9\t\n\t$SKETCHINC\t\n\t40\t\n\t0.1\t\n\t9\t\n\t$FILLETRAD\t\n\t40\t\n\t0\t\n\t9\t\n\t$AUNITS\t\n\t70\t\n\t0\t\n\t9\t\n\t$AUPREC\t\n\t70\t\n\t0\t\n\t9\t\n\t$MENU\t\n\t1\t\n\t.\t\n\t9\t\n\t$ELEVATION\t\n\t40\t\n\t0\t\n\t9\t\n\t$PELEVATION\t\n\t40\t\n\t0\t\n\t9\t\n\t$THICKNESS\t\n\t40\t\n\t0\t\n\t9\t\n\t$LIMCHECK\t\n\t70\t\n\t0\t\n\t9\t\n\t$CHAMFERA\t\n\t40\t\n\t0\t\n\t9\t\n\t$CHAMFERB\t\n\t40\t\n\t0\t\n\t9\t\n\t$CHAMFERC\t\n\t40\t\n\t0\t\n\t9\t\n\t$CHAMFERD\t\n\t40\t\n\t0\t\n\t9\t\n\t$SKPOLY\t\n\t70\t\n\t0\t\n\t9\t\n\t$TDCREATE\t\n\t40\t\n\t2453294.417\t\n\t9\t\n\t$TDUCREATE\t\n\t40\t\n\t2453294.626\t\n\t9\t\n\t$TDUPDATE\t\n\t40\t\n\t2453294.423\t\n\t9\t\n\t$TDUUPDATE\t\n\t40\t\n\t2453294.632\t\n\t9\t\n\t$TDINDWG\t\n\t40\t\n\t0.005787037\t\n\t9\t\n\t$TDUSRTIMER\t\n\t40\t\n\t0.005786852\t\n\t9\t\n\t$USRTIMER\t\n\t70\t\n\t1\t\n\t9\t\n\t$ANGBASE\t\n\t50\t\n\t0\t\n\t9\t\n\t$ANGDIR\t\n\t70\t\n\t0\t\n\t9\t\n\t$PDMODE\t\n\t70\t\n\t0\t\n\t9\t\n\t$PDSIZE\t\n\t40\t\n\t0\t\n\t9\t\n\t$PLINEWID\t\n\t40\t\n\t0\t\n\t9\t\n\t$SPLFRAME\t\n\t70\t\n\t0\t\n\t9\t\n\t$SPLINETYPE\t\n\t70\t\n\t6\t\n\t9\t\n\t$SPLINESEGS\t\n\t70\t\n\t8\t\n\t9\t\n\t$HANDSEED\t\n\t5\t\n\t50\t\n\t9\t\n\t$SURFTAB1\t\n\t70\t\n\t6\t\n\t9\t\n\t$SURFTAB2\t\n\t70\t\n\t6\t\n\t9\t\n\t$SURFTYPE\t\n\t70\t\n\t6\t\n\t9\t\n\t$SURFU\t\n\t70\t\n\t6\t\n\t9\t\n\t$SURFV\t\n\t70\t\n\t6\t\n\t9\t\n\t$UCSBASE\t\n\t2\t\n\t\t\n\t9\t\n\t$UCSNAME\t\n\t2\t\n\t\t\n\t9\t\n\t$UCSORG\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$UCSXDIR\t\n\t10\t\n\t1\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$UCSYDIR\t\n\t10\t\n\t0\t\n\t20\t\n\t1\t\n\t30\t\n\t0\t\n\t9\t\n\t$UCSORTHOREF\t\n\t2\t\n\t\t\n\t9\t\n\t$UCSORTHOVIEW\t\n\t70\t\n\t0\t\n\t9\t\n\t$UCSORGTOP\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$UCSORGBOTTOM\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$UCSORGLEFT\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$UCSORGRIGHT\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$UCSORGFRONT\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$UCSORGBACK\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$PUCSBASE\t\n\t2\t\n\t\t\n\t9\t\n\t$PUCSNAME\t\n\t2\t\n\t\t\n\t9\t\n\t$PUCSORG\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$PUCSXDIR\t\n\t10\t\n\t1\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$PUCSYDIR\t\n\t10\t\n\t0\t\n\t20\t\n\t1\t\n\t30\t\n\t0\t\n\t9\t\n\t$PUCSORTHOREF\t\n\t2\t\n\t\t\n\t9\t\n\t$PUCSORTHOVIEW\t\n\t70\t\n\t0\t\n\t9\t\n\t$PUCSORGTOP\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$PUCSORGBOTTOM\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$PUCSORGLEFT\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$PUCSORGRIGHT\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$PUCSORGFRONT\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$PUCSORGBACK\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$USERI1\t\n\t70\t\n\t0\t\n\t9\t\n\t$USERI2\t\n\t70\t\n\t0\t\n\t9\t\n\t$USERI3\t\n\t70\t\n\t0\t\n\t9\t\n\t$USERI4\t\n\t70\t\n\t0\t\n\t9\t\n\t$USERI5\t\n\t70\t\n\t0\t\n\t9\t\n\t$USERR1\t\n\t40\t\n\t0\t\n\t9\t\n\t$USERR2\t\n\t40\t\n\t0\t\n\t9\t\n\t$USERR3\t\n\t40\t\n\t0\t\n\t9\t\n\t$USERR4\t\n\t40\t\n\t0\t\n\t9\t\n\t$USERR5\t\n\t40\t\n\t0\t\n\t9\t\n\t$WORLDVIEW\t\n\t70\t\n\t1\t\n\t9\t\n\t$SHADEDGE\t\n\t70\t\n\t3\t\n\t9\t\n\t$SHADEDIF\t\n\t70\t\n\t70\t\n\t9\t\n\t$TILEMODE\t\n\t70\t\n\t1\t\n\t9\t\n\t$MAXACTVP\t\n\t70\t\n\t64\t\n\t9\t\n\t$PINSBASE\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t30\t\n\t0\t\n\t9\t\n\t$PLIMCHECK\t\n\t70\t\n\t0\t\n\t9\t\n\t$PEXTMIN\t\n\t10\t\n\t1.00E+20\t\n\t20\t\n\t1.00E+20\t\n\t30\t\n\t1.00E+20\t\n\t9\t\n\t$PEXTMAX\t\n\t10\t\n\t-1.00E+20\t\n\t20\t\n\t-1.00E+20\t\n\t30\t\n\t-1.00E+20\t\n\t9\t\n\t$PLIMMIN\t\n\t10\t\n\t0\t\n\t20\t\n\t0\t\n\t9\t\n\t$PLIMMAX\t\n\t10\t\n\t12\t\n\t20\t\n\t9\t\n\t9\t\n\t$UNITMODE\t\n\t70\t\n\t0\t\n\t9\t\n\t$VISRETAIN\t\n\t70\t\n\t1\t\n\t9\t\n\t$PLINEGEN\t\n\t70\t\n\t0\t\n\t9\t\n\t$PSLTSCALE\t\n\t70\t\n\t1\t\n\t9\t\n\t$TREEDEPTH\t\n\t70\t\n\t3020\t\n\t9\t\n\t$CMLSTYLE\t\n\t2\t\n\tStandard\t\n\t9\t\n\t$CMLJUST\t\n\t70\t\n\t0\t\n\t9\t\n\t$CMLSCALE\t\n\t40\t\n\t1\t\n\t9\t\n\t$PROXYGRAPHICS\t\n\t70\t\n\t1\t\n\t9\t\n\t$MEASUREMENT\t\n\t70\t\n\t0\t\n\t9\t\n\t$CELWEIGHT\t\n\t370\t\n\t-1\t\n\t9\t\n\t$ENDCAPS\t\n\t280\t\n\t0\t\n\t9\t\n\t$JOINSTYLE\t\n\t280\t\n\t0\t\n\t9\t\n\t$LWDISPLAY\t\n\t290\t\n\t0\t\n\t9\t\n\t$INSUNITS\t\n\t70\t\n\t1\t\n\t9\t\n\t$HYPERLINKBASE\t\n\t1\t\n\t\t\n\t9\t\n\t$STYLESHEET\t\n\t1\t\n\t\t\n\t9\t\n\t$XEDIT\t\n\t290\t\n\t1\t\n\t9\t\n\t$CEPSNTYPE\t\n\t380\t\n\t0\t\n\t9\t\n\t$PSTYLEMODE\t\n\t290\t\n\t1\t\n\t9\t\n\t$FINGERPRINTGUID\t\n\t2\t\n\t{6DD2128A-05E9-4F21-B460-FADABC092DED}\t\n\t9\t\n\t$VERSIONGUID\t\n\t2\t\n\t{50027AB1-25DB-4B85-8024-C438D2811C96}\t\n\t9\t\n\t$EXTNAMES\t\n\t290\t\n\t1\t\n\t9\t\n\t$PSVPSCALE\t\n\t40\t\n\t0\t\n\t9\t\n\t$OLESTARTUP\t\n\t290\t\n\t0\t\n\t0\t\n\tENDSEC\t\n\t0\t\n\tSECTION\t\n\t2\t\n\tCLASSES\t\n\t0\t\n\tCLASS\t\n\t1\t\n\tACDBDICTIONARYWDFLT\t\n\t2\t\n\tAcDbDictionaryWithDefault\t\n\t3\t\n\tObjectDBX Classes\t\n\t90\t\n\t0\t\n\t280\t\n\t0\t\n\t281\t\n\t0\t\n\t0\t\n\tCLASS\t\n\t1\t\n\tTABLESTYLE\t\n\t2\t\n\tAcDbTableStyle\t\n\t3\t\n\tObjectDBX Classes\t\n\t90\t\n\t2047\t\n\t280\t\n\t0\t\n\t281\t\n\t0\t\n\t0\t\n\tCLASS\t\n\t1\t\n\tDICTIONARYVAR\t\n\t2\t\n\tAcDbDictionaryVar\t\n\t3\t\n\tObjectDBX Classes\t\n\t90\t\n\t0\t\n\t280\t\n\t0\t\n\t281\t\n\t0\t\n\t0\t\n\tCLASS\t\n\t1\t\n\tACDBPLACEHOLDER\t\n\t2\t\n\tAcDbPlaceHolder\t\n\t3\t\n\tObjectDBX Classes\t\n\t90\t\n\t0\t\n\t280\t\n\t0\t\n\t281\t\n\t0\t\n\t0\t\n\tCLASS\t\n\t1\t\n\tLAYOUT\t\n\t2\t\n\tAcDbLayout\t\n\t3\t\n\tObjectDBX Classes\t\n\t90\t\n\t0\t\n\t280\t\n\t0\t\n\t281\t\n\t0\t\n\t0\t\n\tENDSEC\t\n";

    /// <summary>
    /// The closing group-0/EOF pair, appended last by DrawPrimesDXF. The StreamReader overload of
    /// RenderDXFDrawing stops reading at the first line that reads EOF.
    /// </summary>
    protected const string END_DXF = "  0" + "\n" + "EOF" + "\n";
    #endregion

    /// <summary>
    /// When true, WriteLayersInTableSections emits a TABLES section with one LAYER entry per
    /// visible layer name. When false, layers exist in the output only as names on the entities.
    /// </summary>
    protected bool bSaveLayerInfo;
    /// <summary>
    /// Checked by WriteEntities for every prime whose type name ends in DrawDimensionLine. Such
    /// primes are written only while this is true.
    /// </summary>
    protected bool bExportDimensionLine;
    /// <summary>
    /// When true, both export paths first merge all containers through CombineLayerContainers
    /// instead of writing oAL as it is.
    /// </summary>
    protected bool bPCasLayer;
    /// <summary>
    /// Defaults to true, which makes WriteEntities write every prime as its own entity. Only when
    /// it is false can layers flagged bSaveAsPoly be written as a single polyline through
    /// DrawDXFAsPoly.
    /// </summary>
    protected bool bExportPolylineAsLineArcs;
    /// <summary>
    /// When false, WriteEntities skips every prime that is a DrawText or derives from it.
    /// </summary>
    protected bool m_bExportDrawText;

    /// <summary>
    /// Chains to the list constructor with null, so PrimeContainers must be assigned before any
    /// export produces DXF.
    /// </summary>
    public RenderDXF():this(null as ArrayList){}

    // the "\n" is used sometimes instead of Environment.NewLine since some output
    // devices require "\n" to be there
    protected string N = "\n";

    protected ArrayList edges = new ArrayList();
    /// <summary>
    /// The two open ends of the glass piece being assembled in ParseToLayers: [0],[1] hold X,Y of
    /// one end and [2],[3] the other. ParseToLayers seeds them from the first prime of a piece, and
    /// ComparePrime moves whichever end a new prime touches.
    /// </summary>
    protected double[] corners = new double[4];
    /// <summary>
    /// ComparePrime assigns corners to this field after a match, after which both fields refer to
    /// the same array.
    /// </summary>
    protected double[] cornersBackup = new double[4];


    /// <summary>
    /// Defaults: no layer table, no dimension lines, no layer merging, polylines written as
    /// separate lines and arcs, and text exported.
    /// </summary>
    public RenderDXF(ArrayList oAL){
        this.oAL = oAL;
        bSaveLayerInfo = false;
        bExportDimensionLine = false;
        bPCasLayer = false;
        bExportPolylineAsLineArcs = true;
        m_bExportDrawText = true;
    }

    /// <summary>
    /// gets or sets the primes to be drawn.
    /// </summary>
    public ArrayList PrimeContainers
    {
        get{return oAL;}
        set{oAL = value;}
    }

    /// <summary>
    /// Read by WriteEntities together with each layer's bSaveAsPoly flag. ParseToLayers sets that
    /// flag on import for layers that hold polyline segments.
    /// </summary>
    public bool ExportPolylineAsLineArcs
    {
        get{return bExportPolylineAsLineArcs;}
        set{bExportPolylineAsLineArcs = value;}
    }

    /// <summary>
    /// get or sets whether to retain all layers or just the Primary layers (clusters, backer, caming, glass)
    /// </summary>
    public bool PCasLayer
    {
        get{return bPCasLayer;}
        set{bPCasLayer = value;}
    }

    /// <summary>
    /// Gets or sets whether layer information should be saved; defaults to
    /// false for standard DXF formatting, but if a file will be edited in
    /// AutoCAD, especially if non DXF specific layers are used, this should be
    /// set to true.
    /// </summary>
    public bool SaveLayerInfo
    {
        get{ return bSaveLayerInfo; }
        set{ bSaveLayerInfo = value; }
    }

    /// <summary>
    /// Gets or sets whether non shape generating stuff should be exported.
    /// This includes dimensions, leaders, and misc shapes (shapes flagged to
    /// not generate shapes, as in plans with NoGenerate).
    /// Defaults to false.
    /// </summary>
    public bool ExportDimensionLine
    {
        get{ return bExportDimensionLine; }
        set{ bExportDimensionLine = value; }
    }

    /// <summary>
    /// Gets or sets whether text should be exported that is drawn with the TextDraw method.
    /// This includes dimensions, measure psm tins, notes and special notes.
    /// Defaults to true.
    /// </summary>
    public bool ExportDrawText
    {
        get{ return m_bExportDrawText; }
        set{ m_bExportDrawText = value; }
    }

    /// <summary>
    /// set or get whether you want to keep all layers or only the Primary layers of a S2 Plans
    ///S2 Plan Layers:
    ///Glass, Caming, Backer, Cluster, GRV do to, MISC, UtilityGLASS, UtilityLIGHT, UtilityTYPE, UtilityREGION
    ///*******************************
    ///Primary Layers:
    ///Glass, Caming, Backer, Cluster
    ///*******************************
    ///Official S2 Plan layer Names are:
    ///S2 Glass, S2 Caming Line, S2 River, S2 Leaded Borders, S2 Grv, S2 Misc, S2 Glass GRV Line
    ///
    /// </summary>
    /// <param name="VisibleLayers">If null, all layers will be combined</param>
    protected virtual ArrayList CombineLayerContainers(ArrayList VisibleLayers)
    {
        // Works on the current oAL. Both callers, DrawVdDXF and DrawPrimesDXF, check oAL for null
        // before they get here.
        return CombineLayerContainers(oAL, VisibleLayers);
    }

    /// <summary>
    /// set or get whether you want to keep all layers or only the Primary layers of a S2 Plans
    ///S2 Plan Layers:
    ///Glass, Caming, Backer, Cluster, GRV do to, MISC, UtilityGLASS, UtilityLIGHT, UtilityTYPE, UtilityREGION
    ///*******************************
    ///Primary Layers:
    ///Glass, Caming, Backer, Cluster
    ///*******************************
    ///Official S2 Plan layer Names are:
    ///S2 Glass, S2 Caming Line, S2 River, S2 Leaded Borders, S2 Grv, S2 Misc, S2 Glass GRV Line
    ///
    /// </summary>
    /// <param name="alPrimeContainers">The container to combine</param>
    /// <param name="VisibleLayers">If VisibleLayers isn't null then only those layers will be used</param>
    protected virtual ArrayList CombineLayerContainers(ArrayList alPrimeContainers,
                                                        ArrayList VisibleLayers)
    {
        // The merge is built from the GetClone results rather than from the containers in
        // alPrimeContainers themselves. The layers of non-glass containers are moved as the cloned
        // LayerContainer objects.
        ArrayList alCopy = new ArrayList();

        // clone all the layers
        foreach(PrimeContainer oCon in alPrimeContainers)
        {
            alCopy.Add(oCon.GetClone());
        }

        // Every surviving layer lands in this one container, so the method always returns a list
        // with exactly one element.
        PrimeContainer oNewCon = new PrimeContainer();
        // Both patterns match anywhere in the name and ignore case, so a container named "Stained
        // Glass 2" or "CLUSTERS" is kept as its own layer.
        Regex oReG = new Regex("glass", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex oRec = new Regex("cluster", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);

        for(int i=0; i<alCopy.Count; i++)
        {
            PrimeContainer oCon = (PrimeContainer)alCopy[i];

            // Containers with no layers contribute nothing at all, not even an empty layer.
            if(oCon.oLayers.Count > 0)
            {
                // A glass or cluster container is flattened into one new layer that carries the
                // container's name, Limits and the color of its first layer. It takes the primes
                // of every layer inside that container.
                if(oReG.IsMatch(oCon.sName) || oRec.IsMatch(oCon.sName))
                {
                    // keep glass and clusters broken out
                    LayerContainer layerMaster = (LayerContainer)oCon.oLayers[0];
                    LayerContainer oNewLayer = new LayerContainer();

                    oNewLayer.sLayerName = oCon.sName;
                    // An unnamed container gets a 1-based positional name; for example, the third
                    // container (i = 2) becomes "Layer3".
                    if(oNewLayer.sLayerName.Length <= 0)
                        oNewLayer.sLayerName = "Layer" + (i+1).ToString();
                    // Registers the merged name in the caller's visibility list so that later
                    // IsLayerVisible checks accept this new layer. This changes the list passed
                    // in, which is why both export methods pass a clone of their argument.
                    if(VisibleLayers != null)
                        VisibleLayers.Add(new LayerTag(oNewLayer.sDisplayName,oNewLayer.sLayerName,true));
                    oNewLayer.Limits = oCon.Limits;
                    oNewLayer.color = layerMaster.color;

                    foreach(LayerContainer oLayer in oCon.oLayers)
                    {
                        // With no visibility list every source layer is taken, including those
                        // marked Invisible. With a list, a layer must be visible in it and must
                        // not be Invisible.
                        if(VisibleLayers == null ||
                            (RenderDrawing.IsLayerVisible(VisibleLayers,oLayer.sLayerName) && !oLayer.Invisible))
                        {
                            foreach(object oPrime in oLayer.oPrimes)
                            {
                                oNewLayer.AddPrime(oPrime);
                            }
                        }
                    }
                    // The merged layer is added even when the visibility filter let no primes
                    // through, so it can be empty.
                    oNewCon.AddLayer(oNewLayer);
                }
                else
                {
                    // bundle together all the contents of other primecontainers into one
                    // PrimeContainer
                    foreach(LayerContainer oLayer in oCon.oLayers)
                        oNewCon.AddLayer(oLayer);
                }
            }
        }
        alCopy.Clear();

        alCopy.Add(oNewCon);
        return alCopy;
    }


    /// <summary>
    /// Exports a DXF version of the currently set Primes to a file.
    /// </summary>
    /// <param name="sFileName">Name of file to write to</param>
    /// <param name="oVisibilityLayers">ArrayList of visibility layers</param>
    public virtual bool DrawVdDXF(string sFileName, ArrayList oVisibilityLayers)
    {
        // Returns false with no message when nothing is set. Exceptions in the export itself are
        // reported by a message box further down.
        if(oAL == null)
            return false;
        ArrayList prmconToPlot = oAL;

        ArrayList visibilityLayers = null;
        // ArrayList.Clone is a shallow copy, which is enough because CombineLayerContainers only
        // adds LayerTag entries to the list and does not change the existing ones.
        if (oVisibilityLayers != null)
            visibilityLayers = (ArrayList)oVisibilityLayers.Clone();

        if (bPCasLayer)
        {
            prmconToPlot = CombineLayerContainers(visibilityLayers);
        }

        try
        {
            // The exporter is bound by assembly name and full type name at run time. A missing
            // assembly makes Assembly.Load throw. An unknown type makes CreateInstance return
            // null, so the ExportAs call throws. Both exceptions end in the catch below.
            string dllName = "VectorDrawLib";
            Assembly dllCaller = Assembly.Load(dllName);
            IVectorDrawLib vdDXFExporter = (IVectorDrawLib)dllCaller.CreateInstance("DorroTo.RenderControl.VectorDrawLib");
            vdDXFExporter.ExportAs(prmconToPlot, visibilityLayers, sFileName);
        }
        catch (Exception ex)

        {
            // Builds the text from localized resource strings, the exception message and the stack
            // trace. It is shown in a modal MessageBox, so this path needs a UI context, and the
            // method then returns false.
            string sMessage = RenderControlResources.Strings.AnExceptionOccurredInDrawVdDXF;
            sMessage += RenderControlResources.Strings.Message + ex.Message + Environment.NewLine + Environment.NewLine;
            sMessage += RenderControlResources.Strings.StackTrace + Environment.NewLine + ex.StackTrace + Environment.NewLine + Environment.NewLine;
            MessageBox.Show(sMessage);
            return false;
        }

        return true;
    }


    /// <summary>
    /// A null layer list means no visibility filter: every layer not marked Invisible is written.
    /// </summary>
    public virtual string DrawPrimesDXF()
    {
        return DrawPrimesDXF(null);
    }

    /// <summary>
    /// Returns a DXF version of the currently set Primes.  The layers returned
    /// are in the ArrayList and contain the keywords
    /// </summary>
    /// <param name="alKeywords">the list of keywords for the desired layers each with "AND" operator</param>
    public virtual string DrawPrimesDXF2(ArrayList alKeywords)
    {
        // make regular expressions with the keywords
        ArrayList regExLayers = new ArrayList();
        // Each keyword string is one alternative, and its space-separated words must all match
        // (AND). For example, {"glass 2", "caming"} keeps layers whose name contains both "glass"
        // and "2", and also layers that contain "caming". Each word is used as a regular
        // expression, so characters such as "." or "(" keep their regex meaning.
        foreach(string sKeyword in alKeywords)
        {
            ArrayList regExAND = new ArrayList();
            // Splitting on single spaces yields empty words where spaces repeat. An empty pattern
            // matches every name, so such words do not narrow the match.
            foreach(string str in sKeyword.Trim().Split(" ".ToCharArray()))
            {
                Regex regExKeyword = new Regex(str.Trim(), RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
                regExAND.Add(regExKeyword);
            }
            regExLayers.Add(regExAND);
        }

        // determine a list of the layers used
        ArrayList layerslist = new ArrayList();
        foreach(PrimeContainer con in oAL)
        {
            foreach(LayerContainer layer in con.oLayers)
            {
                // loop through and test if the layer should be kept
                foreach(ArrayList regExAND in regExLayers)
                {
                    // Starts true and is ANDed with each word's match. Split always returns at
                    // least one word, so an alternative never passes without being tested.
                    bool isMatch = true;
                    foreach(Regex re in regExAND)
                    {
                        isMatch &= re.IsMatch(layer.sLayerName);
                    }
                    if(isMatch)
                    {
                        // Stops at the first matching alternative, so a layer is listed once per
                        // container. The same name in two containers is listed twice.
                        LayerTag newLayer = new LayerTag(layer.sDisplayName, layer.sLayerName, true);
                        layerslist.Add(newLayer);
                        break;
                    }
                }
            }
        }
        // call the old method with this layer list
        return DrawPrimesDXF(layerslist);
    }



    public virtual string DrawPrimesDXF(ArrayList oLayers)
    {
        // Null primes produce this plain sentence instead of DXF. Callers can tell the two apart
        // only by the content of the string.
        if(oAL == null)
            return "No primes set; use the PrimeContainers property to set them before attempting to draw.";

        string sRetValue = null;
        ArrayList alCopyOfPrimes = oAL;

        ArrayList layers = null;
        // Cloned so that CombineLayerContainers can add merged layer tags without changing the
        // caller's list.
        if (oLayers != null)
            layers = (ArrayList)oLayers.Clone();

        if (bPCasLayer)
        {
            alCopyOfPrimes = CombineLayerContainers(layers);
        }


        // now actually draw them to the specified
        StringBuilder sb = new StringBuilder();
        try
        {
            // The sections are appended in DXF order: header hook, TABLES, ENTITIES and finally
            // EOF. The base WriteHeaderSection writes nothing, so base output starts with TABLES
            // or, without layer info, with ENTITIES.
            WriteHeaderSection(ref sb, layers,alCopyOfPrimes);

            WriteLayersInTableSections(ref sb, layers,alCopyOfPrimes);

            WriteEntities(ref sb, layers, alCopyOfPrimes);

            sb.Append(END_DXF);

            sRetValue = sb.ToString();
        }
        catch(Exception ex)
        {
            // An exception is not rethrown. The returned string holds the DXF written so far
            // followed by the message and stack trace, so it is no longer a valid DXF file.
            sRetValue = sb.ToString() + "\n\n\n";
            sRetValue += "An exception occurred while generating the DXF file.\n\n";
            sRetValue += "Message: " + ex.Message + "\n\n";
            sRetValue += "Stack trace: \n" + ex.StackTrace + "\n\n";
        }

        return sRetValue;
    }


    protected virtual void WriteHeaderSection(ref StringBuilder stringBuilder, ArrayList visibilityLayers,
                                                ArrayList primes)
    {
        // Empty in this class; a subclass that overrides it can put a HEADER section in front of
        // the tables.
        return;
    }

    protected virtual void WriteLayersInTableSections(ref StringBuilder stringBuilder,
                                                        ArrayList visibilityLayers,
                                                        ArrayList primes)
    {
        // write the layer information
        if(bSaveLayerInfo)
        {
            // specify the layer section, this is used incase AutoCAD complains that
            // a specified layer is missing from the file being opened.
            string sLayerSection = "";

            // Remembers layer names already handled, so a name that appears in several containers
            // gets a single LAYER entry, taken from the first visible layer with that name.
            ArrayList alProcessedLayers = new ArrayList();
            foreach(PrimeContainer container in primes)
            {
                foreach(LayerContainer layer in container.oLayers)
                {
                    // only covert visible layers to DXF
                    if(!layer.Invisible)
                    {
                        // make sure only visible layers are saved
                        if(visibilityLayers == null ||
                            RenderDrawing.IsLayerVisible(visibilityLayers, layer.sLayerName))
                        {
                            if(!alProcessedLayers.Contains(layer.sLayerName))
                            {
                                alProcessedLayers.Add(layer.sLayerName);
                                // The name is recorded before this check, so a layer saved as a
                                // polyline gets no table entry. A later non-polyline layer with
                                // the same name gets none either.
                                if(!layer.bSaveAsPoly)
                                    sLayerSection += layer.DrawDXFLayerInfo();
                            }
                        }
                    }
                }
            }

            // When no layer produced any text, the whole TABLES section is left out rather than
            // written empty.
            if(sLayerSection.Length > 0)
            {
                // Group 0 opens a SECTION, group 2 names it TABLES, and a LAYER TABLE with the
                // AcDbSymbolTable subclass marker (group 100) follows. The entries are then closed
                // by ENDTAB and ENDSEC.
                stringBuilder.Append("  0" + N);
                stringBuilder.Append("SECTION" + N);
                stringBuilder.Append("  2" + N);
                stringBuilder.Append("TABLES" + N);

                stringBuilder.Append("  0" + N);
                stringBuilder.Append("TABLE" + N);
                stringBuilder.Append("  2" + N);
                stringBuilder.Append("LAYER" + N);
                stringBuilder.Append("100" + N);
                stringBuilder.Append("AcDbSymbolTable" + N);

                stringBuilder.Append(sLayerSection);

                stringBuilder.Append("  0" + N);
                stringBuilder.Append("ENDTAB" + N);
                stringBuilder.Append("  0" + N);
                stringBuilder.Append("ENDSEC"+ N);
            }
        }
    } // WriteLayersInTableSections

    protected virtual void WriteEntities(ref StringBuilder stringBuilder, ArrayList visibilityLayers,
                                            ArrayList primes)
    {

        // All entities go into one ENTITIES section that is opened here and closed after the
        // loops.
        stringBuilder.Append("  0\nSECTION\n  2\nENTITIES\n");
        PrimeContainer oPrC;
        LayerContainer oLr;
        // i indexes the containers and j the layers inside each container. Both also feed the
        // handle seed of the polyline path.
        for(int i = 0; i < primes.Count; i++)
        {
            oPrC = (PrimeContainer)primes[i];
            for(int j = 0; j < oPrC.oLayers.Count; j++)
            {
                oLr = (LayerContainer)oPrC.oLayers[j];
                // only covert visible layers to DXF
                if(!oLr.Invisible)
                {
                    // Here a null list and an empty list both mean "all layers".
                    // WriteLayersInTableSections, by contrast, passes an empty list on to
                    // IsLayerVisible.
                    if(visibilityLayers == null || visibilityLayers.Count == 0 || RenderDrawing.IsLayerVisible(visibilityLayers, oLr.sLayerName))
                    {
                        if(!bExportPolylineAsLineArcs && oLr.bSaveAsPoly)
                        {
                            // Derives a per-layer handle seed and writes it in hexadecimal. For
                            // example, container 0, layer 2 gives 16 + 10 + 2 = 28 = "1C", and
                            // container 1, layer 0 gives 36 = "24".
                            int hSeed = 16 + ((i + 1) * 10) + j;
                            oLr.DrawDXFAsPoly(ref stringBuilder, oPrC.sName, hSeed.ToString("X"), bExportDimensionLine, m_bExportDrawText);
                        }
                        else
                        {
                            for(int k = 0; k < oLr.oPrimes.Count; k++)
                            {
                                // The test compares the runtime type name as a string, so any type
                                // whose full name ends in DrawDimensionLine is held back unless
                                // ExportDimensionLine is set.
                                if(!oLr.oPrimes[k].GetType().ToString().EndsWith("DrawDimensionLine")
                                    || bExportDimensionLine)
                                {
                                    // Each prime must implement IDrawItems. Any other object makes
                                    // the cast throw, and DrawPrimesDXF then returns the partial
                                    // output with the error text.
                                    if(!(oLr.oPrimes[k] is DrawText)
                                        || m_bExportDrawText)
                                        ((IDrawItems)(oLr.oPrimes[k])).DrawThisPrimeDXF(ref stringBuilder,
                                                                                        oLr.sLayerName);
                                }
                            }
                        }
                    }
                }
            }
        }
        stringBuilder.Append("  0\nENDSEC\n");
    } // WriteEntities


    /// <summary>
    /// reader = the reader of DXF formatted text
    /// </summary>
    /// <param name="reader"></param>
    public virtual ArrayList RenderDXFDrawing(StreamReader reader)
    {
        // Lines alternate between a group code and its value. pair tracks which one comes next,
        // and Line counts every line read.
        string sEnd = "EOF";
        int pair = 0;//alternate between code and value on each line
        int code = 0;
        int Line = 0;
        string dataPoint = "";
        GroupCodeValuePair oPair = new GroupCodeValuePair();
        GroupCodeValuePairList alPairs = new GroupCodeValuePairList();

        // A null reader yields an empty list, which ParseToLayers turns into an empty result.
        if(reader == null)
            return new ArrayList();

        // read in the DXF into a GroupCodeValuePairList object
        while ((dataPoint = reader.ReadLine()) != null)
        {
            // Trimming lets right-aligned codes such as "  0" parse and removes padding from
            // values. An empty or non-numeric code line still makes Convert.ToInt32 throw, and
            // nothing here catches it.
            dataPoint = dataPoint.Trim();
            if(pair == 0)
            {
                code = Convert.ToInt32(dataPoint);
                oPair = new GroupCodeValuePair();
                oPair.GroupCode = code;
                pair++;
            }
            else
            {
                oPair.Value = dataPoint;
                oPair.LineNumber = Line;
                alPairs.Add(oPair);
                pair = 0;
            }
            Line++;
            // Any line reading EOF, in any case, ends the read. It is checked after the pair is
            // stored, so the closing 0/EOF pair is kept in the list.
            if (dataPoint.ToUpper().Equals(sEnd))
                break;
        }

        return ParseLayersAndEntities(alPairs);
    }

    /// <summary>
    /// Returns an ArrayList of PrimeConatiners with major drawing properties set such as LayerName. 
    /// Subsequently you need to call some other function that determines what kind of drawing this dxf is and adjusts layers accordingly.
    /// </summary>
    /// <param name="sDXF"></param>
    public virtual ArrayList RenderDXFDrawing(string sDXF)
    {
        int Index = 0;//alternate between code and value on each line
        int code = 0;
        int Line = 0;
        string strLine = "";
        GroupCodeValuePair oPair = new GroupCodeValuePair();
        GroupCodeValuePairList oPairs = new GroupCodeValuePairList();

        // read in the DXF into a GroupCodeValuePairList object
        if(sDXF.Length <= 0)
            return new ArrayList();

        // split DXF into lines
        int endLine = sDXF.IndexOf("\n");
        // Only text followed by "\n" is read, so a last line without a trailing newline is
        // ignored. For example, "  0\nEOF" produces a code but no completed pair. A "\r" before
        // the newline is removed by Trim.
        while (endLine >= 0)
        {
            // get the beginning to that line
            strLine = sDXF.Substring(0, endLine+1).Trim();

            // delete the line we just retrieved
            sDXF = sDXF.Remove(0, endLine+1);

            // handle the group code
            if(Index == 0)
            {
                // A non-numeric code line throws FormatException out of this method.
                code = Convert.ToInt32(strLine);
                oPair = new GroupCodeValuePair();
                oPair.GroupCode = code;
                Index++;
            }
            else // then must be the value
            {
                oPair.Value = strLine;
                oPair.LineNumber = Line;
                oPairs.Add(oPair);
                Index = 0;
            }
            ++Line;

            // find the next line ending
            endLine = sDXF.IndexOf("\n");
        }

        return ParseLayersAndEntities(oPairs);
    }

    protected virtual ArrayList ParseLayersAndEntities(GroupCodeValuePairList alPairs)
    {
        // The result is a list holding one PrimeContainer. Every layer found goes into that
        // container.
        ArrayList CalPrimeContainer = new ArrayList();
        // The pair list is loaded and the entity, table and block sections are built from it
        // before EntitiesSection and TablesSection are read below.
        DXFFile oFile = new DXFFile(alPairs);

        oFile.InitializePairs();
        oFile.InitializeEntitiesSection();
        oFile.InitializeTablesSection();
        oFile.InitializeBlocksSection();
        SectionEntities oEntities = oFile.EntitiesSection;

        // used to keep track of the prime containers
        ArrayList alPrimes = new ArrayList();

        // save information about the layers used
        foreach(Layer oLayer in oFile.TablesSection.Layers)
        {
            LayerContainer oLayerCon = new LayerContainer();
            // A layer without a color number keeps the LayerContainer default color. A layer
            // without a name is skipped, so entities that reference it find no container and are
            // dropped by AddToLayer.
            if(oLayer.ColorNumber.Value.Length > 0)
                oLayerCon.color = MyUtility.ACI2Color(oLayer.ColorNumber.Value);
            oLayerCon.sLayerName = oLayer.Name.Value;
            if(oLayerCon.sLayerName.Length > 0)
                alPrimes.Add(oLayerCon);
        }

        // if no layers were found, but entities exist then use
        // their layer info to make a better rendering
        if(alPrimes.Count <= 0 && oEntities != null)
        {
            // look at all primes and determine the color used
            for(int i = 0; i < oEntities.AllEntities.Count; i++)
            {
                string sLayer = "";
                string sColor = "";
                IEntity oEnt = (IEntity)(oEntities.AllEntities[i]);
                // Entity types not listed leave sLayer empty and create no layer. Their primes are
                // later dropped too, since AddToLayer finds no container for them.
                switch(oEnt.Type)
                {
                    case EEntityTypes.LWPolyLine:
                        DXFLWPolyline oPlyLine = (DXFLWPolyline)oEnt;
                        sLayer = oPlyLine.LayerName.Value;
                        sColor = oPlyLine.ColorNumber.Value;
                        break;
                    case EEntityTypes.Line:
                        DXFLine oLine = (DXFLine)oEnt;
                        sLayer = oLine.LayerName.Value;
                        sColor = oLine.ColorNumber.Value;
                        break;
                    case EEntityTypes.Arc:
                        DXFArc oArc = (DXFArc)oEnt;
                        sLayer = oArc.LayerName.Value;
                        sColor = oArc.ColorNumber.Value;
                        break;
                    case EEntityTypes.Circle:
                        DXFCircle oCircle = (DXFCircle)oEnt;
                        sLayer = oCircle.LayerName.Value;
                        sColor = oCircle.ColorNumber.Value;
                        break;
                    case EEntityTypes.Text:
                    // TEXT and MTEXT entities are both read through DXFText, so the same layer and
                    // color fields serve both.
                    case EEntityTypes.MText:
                        DXFText oText = (DXFText)oEnt;
                        sLayer = oText.LayerName.Value;
                        sColor = oText.ColorNumber.Value;
                        break;
                    case EEntityTypes.Dimension:
                        DXFDimensionLine oDim = (DXFDimensionLine)oEnt;
                        sLayer = oDim.LayerName.Value;
                        sColor = oDim.ColorNumber.Value;
                        break;
                    case EEntityTypes.Hatch:
                        DXFHatch oHatch = (DXFHatch)oEnt;
                        sLayer = oHatch.LayerName.Value;
                        sColor = oHatch.ColorNumber.Value;
                        break;
                    case EEntityTypes.Solid:
                        DXFSolid oSolid = (DXFSolid)oEnt;
                        sLayer = oSolid.LayerName.Value;
                        sColor = oSolid.ColorNumber.Value;
                        break;
                }

                if(sLayer != "")
                {
                    bool isNew = true;
                    // Compares names case-sensitively against every existing layer. Only the first
                    // entity seen on a new layer decides that layer's color.
                    foreach(LayerContainer oLayerCon in alPrimes)
                    {
                        if(oLayerCon.sLayerName.Equals(sLayer))
                            isNew = false;
                    }

                    if(isNew)
                    {
                        LayerContainer oLayerCon = new LayerContainer();
                        if(sColor.Length > 0)
                            oLayerCon.color = MyUtility.ACI2Color(sColor);
                        else
                            oLayerCon.color = GetLayerColor(oFile, oLayerCon.sLayerName);
                        oLayerCon.sLayerName = sLayer;

                        alPrimes.Add(oLayerCon);
                    }
                }
            }
        }

        // go through the entities and add prime objects to their
        // respective layer containers
        if(oEntities != null)
        {
            // Shared by all loop iterations and reassigned in each case of the switch.
            DXFDimensionLine oDXFDim = null;
            DrawDimensionLine oDim = null;
            DXFLWPolyline oLwPline = null;
            DXFLine oDXFLine = null;
            DrawLine oLine = null;
            DXFCircle oDXFCircle = null;
            DXFArc oDXFArc = null;
            DrawArc oArc = null;
            DXFText oDXFText = null;
            DrawText oText = null;
            DXFHatch oDXFHatch = null;
            DrawRegion oHatch = null;
            DXFSolid oDXFSolid = null;

            for(int i = 0; i < oEntities.AllEntities.Count; i++)
            {
                IEntity oEnt = (IEntity)(oEntities.AllEntities[i]);
                switch(oEnt.Type)
                {
                    case EEntityTypes.Dimension:
                        // I know they are actually called lines, but there
                        // is to much code around here that is awaiting a
                        // an overhaul to switch them to DimensionLines
                        // and thus avoid confusion

                        oDXFDim = (DXFDimensionLine)oEnt;

                        float fDimAngle = 0;
                        if(oDXFDim.Angle.Value.Length > 0)
                            fDimAngle = Convert.ToSingle(oDXFDim.Angle.Value, CultureInfo.InvariantCulture);

                        // find out where the text should be
                        // find where lines 1 and 2 go
                        PointF CrossPoint = new PointF();

                        // get points
                        float X1 = Convert.ToSingle(oDXFDim.X0.Value, CultureInfo.InvariantCulture);
                        float Y1 = Convert.ToSingle(oDXFDim.Y0.Value, CultureInfo.InvariantCulture);
                        float X2 = Convert.ToSingle(oDXFDim.TextPointX1.Value, CultureInfo.InvariantCulture);
                        float Y2 = Convert.ToSingle(oDXFDim.TextPointY1.Value, CultureInfo.InvariantCulture);
                        float X3 = Convert.ToSingle(oDXFDim.X3.Value, CultureInfo.InvariantCulture);
                        float Y3 = Convert.ToSingle(oDXFDim.Y3.Value, CultureInfo.InvariantCulture);
                        float X4 = Convert.ToSingle(oDXFDim.X4.Value, CultureInfo.InvariantCulture);
                        float Y4 = Convert.ToSingle(oDXFDim.Y4.Value, CultureInfo.InvariantCulture);

                        // find slopes m of the lines to the center text point
                        float M1 = 0;
                        float M2 = 0;
                        float B1 = 0;

                        // M1 and M2 are the rise and run from the definition point (X1,Y1) to the
                        // text point (X2,Y2). M3 becomes that slope and M4 the slope perpendicular
                        // to it. For example, (0,0) to (2,1) gives M1 = -1, M2 = -2, M3 = 0.5 and
                        // M4 = -2.
                        M1 = Y1 - Y2;
                        M2 = X1 - X2;
                        float M3 = 0;
                        float M4 = 0;

                        // Vertical and horizontal runs cannot produce a finite slope. They set the
                        // marker pairs (1,0) and (0,1) instead, and the next block branches on M4
                        // alone.
                        if(M2 == 0)
                        {
                            M3 = 1;
                            M4 = 0;
                        }
                        else if(M1 == 0)
                        {
                            M3 = 0;
                            M4 = 1;
                        }
                        else
                        {
                            M3 = M1/M2;
                            M4 = -1/M3;
                        }


                        // set all values of x and y
                        if(M4 == 0)
                        {
                            CrossPoint.X = X1;
                            CrossPoint.Y = Y3;
                        }
                        else if(M4 == 1)
                        {
                            CrossPoint.X = X3;
                            CrossPoint.Y = Y1;
                        }
                        else
                        {
                            // B1 is the y-intercept of the perpendicular line through (X3,Y3).
                            // That line is represented by the segment from (X3,Y3) to (0,B1), and
                            // CrossPoint is filled by intersecting it with the segment from the
                            // definition point to the text point.
                            B1 = Y3-M4*X3;
                            DrawLine oDrawLine1 = new DrawLine(X1,Y1,X2,Y2);
                            DrawLine oDrawLine2 = new DrawLine(X3,Y3,0,B1);
                            PointF oSecondPoint = new PointF();
                            PrimeHelper.GetIntersectPoints(oDrawLine1, oDrawLine2,ref CrossPoint, ref oSecondPoint);
                        }

                        // get the text to be displayed
                        // no user font 1st choice,
                        //no measure font 2nd
                        string sDisplayText =  oDXFDim.UserDimensionText.Value;
                        if(sDisplayText.Length <= 0 || sDisplayText.Equals("<>"))
                            sDisplayText = oDXFDim.MeasuredDimensionText.Value;

                        try
                        {
                            // Numeric text is reparsed and printed in the current culture, which
                            // trims trailing zeros: "12.5000" becomes "12.5", or "12,5" under a
                            // comma-decimal locale. Non-numeric text makes float.Parse throw, and
                            // the empty catch keeps it unchanged.
                            sDisplayText = float.Parse(sDisplayText, CultureInfo.InvariantCulture).ToString();
                        }
                        catch {}

                        // A default instance that only supplies the line width, font color, face
                        // and style for the constructor below.
                        DrawDimensionLine oDDL = new DrawDimensionLine();

                        // Builds the dimension from CrossPoint and the definition point with font
                        // size 6.0 and angle orientation.
                        oDim = new DrawDimensionLine(CrossPoint.X,
                                                     CrossPoint.Y,
                                                     X1, Y1,
                                                     oDDL.LineWidth,
                                                     sDisplayText,
                                                     6.0f, oDDL.FontColor, oDDL.Face,
                                                     (int)oDDL.Style,
                                                     DimensionOrientation.Angle,
                                                     true);
                        // Unlike lines and arcs, dimensions do not test for "256". Any non-empty
                        // number, including that one, goes to ACI2Color.
                        if(oDXFDim.ColorNumber.Value.Length > 0)
                            oDim.FontColor = MyUtility.ACI2Color(oDXFDim.ColorNumber.Value);
                        else
                            oDim.FontColor = GetLayerColor(oFile, oDXFDim.LayerName.Value);
                        // Lands in the container whose name equals the entity's layer name.
                        // Without one the dimension is silently discarded.
                        AddToLayer(oDim, oDXFDim.LayerName.Value, alPrimes);
                        break;
                    case EEntityTypes.LWPolyLine:
                        oLwPline = (DXFLWPolyline)oEnt;
                        // int.Parse throws on an empty or non-numeric flag. Only the exact values
                        // 1 and 129 are treated as closed: in the DXF format bit 1 of this flag
                        // marks a closed polyline, and 129 adds bit 128.
                        int iFlag = int.Parse(oLwPline.PolylineFlag.Value);
                        if(iFlag == 1 || iFlag == 129)
                        {
                            // Appending the first vertex again yields the closing segment. For
                            // example, a closed A,B,C becomes A,B,C,A and produces AB, BC and CA.
                            // This changes the vertex list held by the parsed entity.
                            if(oLwPline.Vertices.Count>0)
                            {
                                DXFVertex oVertex = new DXFVertex();
                                oVertex = (DXFVertex)oLwPline.Vertices[0];
                                oLwPline.Vertices.Add(oVertex);
                            }
                        }

                        ArrayList arrLines = new ArrayList();
                        // n vertices give n-1 segments, so a polyline with a single vertex
                        // produces nothing.
                        for(int j = 1; j < oLwPline.Vertices.Count; j++)
                        {
                            DXFVertex oVertex1 = (DXFVertex)oLwPline.Vertices[j-1];
                            DXFVertex oVertex2 = (DXFVertex)oLwPline.Vertices[j];
                            bool Arc = false;

                            // Only the bulge stored on the first vertex of each pair decides
                            // whether that segment is an arc; an empty or zero bulge means a
                            // straight segment.
                            if(oVertex1.Bulge.Value.Length > 0)
                                if(Convert.ToDouble(oVertex1.Bulge.Value, CultureInfo.InvariantCulture) != 0)
                                    Arc = true;
                            if( Arc == true)
                            {
                                // find chord angle a
                                // find distance between two points

                                // bulge x = height of the arc from chord line to the arc
                                // bulge = tan(a/4)
                                double x1 = double.Parse(oVertex1.X.Value, CultureInfo.InvariantCulture);
                                double y1 = double.Parse(oVertex1.Y.Value, CultureInfo.InvariantCulture);
                                double Bulge = double.Parse(oVertex1.Bulge.Value, CultureInfo.InvariantCulture);
                                double x2 = double.Parse(oVertex2.X.Value, CultureInfo.InvariantCulture);
                                double y2 = double.Parse(oVertex2.Y.Value, CultureInfo.InvariantCulture);

                                // Angle is the arc's included angle in radians. A bulge of 1 gives
                                // 4·atan(1) = π, a half circle, and a bulge of 0.5 gives about
                                // 1.8546 rad, roughly 106.26°.
                                double Angle = Math.Abs(4 * Math.Atan(Bulge));
                                double ChordAngle = 0;
                                // The exact-equality test catches half circles. Every branch
                                // inside sets ChordAngle to 0, so the direction of a half circle
                                // does not change it.
                                if(Math.Abs(Bulge) == 1)
                                {
                                    if(x2 > x1)
                                    {
                                        if(Bulge > 0)
                                            ChordAngle = 0;
                                        else
                                            ChordAngle = 0;
                                    }
                                    else
                                    {
                                        if(Bulge > 0)
                                            ChordAngle = 0;
                                        else
                                            ChordAngle = 0;
                                    }
                                }
                                else
                                {
                                    // Both branches compute the same value, because negating both
                                    // the numerator and the denominator leaves the quotient
                                    // unchanged. Equal y values divide by zero, giving an infinite
                                    // argument and an angle of ±π/2; identical points give NaN.
                                    if(Bulge >= 0)
                                    ChordAngle = Math.Atan(-1*(x2-x1)/(y2-y1));
                                    else
                                    ChordAngle = Math.Atan(-1*(x1-x2)/(y1-y2));

                                }

                                // FirstTrig is ChordAngle less half the included angle. Each
                                // candidate start angle below adds an offset to it, and each end
                                // angle lies exactly Angle further on.
                                double FirstTrig = (2*ChordAngle-Angle)/2;
                                // Two candidate offsets are tried: 2π and π in general, or 3π/2
                                // and π/2 for a half circle.
                                double PosAngle = 2* Math.PI;
                                double NegAngle = Math.PI;

                                if(Math.Abs(Bulge) == 1)
                                {
                                    PosAngle = 3.0/2.0*Math.PI;
                                    NegAngle = 1.0/2.0*Math.PI;
                                }

                                double FirstPosAngle = FirstTrig + PosAngle;
                                double FirstNegAngle = FirstTrig + NegAngle;
                                double SecondPosAngle = FirstPosAngle+Angle;
                                double SecondNegAngle = FirstNegAngle+Angle;


                                // Each point lies at center + r·(cos, sin) of its angle, so r =
                                // (x1-x2)/(cos a1 - cos a2), and likewise from the y values. That
                                // gives four radius candidates, two per offset. A zero denominator
                                // yields infinity or NaN.
                                double XPos1 = (x1-x2)/(Math.Cos(FirstPosAngle)-Math.Cos(SecondPosAngle));
                                double YPos1 = (y1-y2)/(Math.Sin(FirstPosAngle)-Math.Sin(SecondPosAngle));

                                double XNeg1 = (x1-x2)/(Math.Cos(FirstNegAngle)-Math.Cos(SecondNegAngle));
                                double YNeg1 = (y1-y2)/(Math.Sin(FirstNegAngle)-Math.Sin(SecondNegAngle));

                                double Center_x = 0;
                                double Center_y = 0;
                                int XY = 0;


                                // For a negative bulge only negative candidates count. Each is
                                // flipped positive and the center is placed relative to the second
                                // point. Every candidate that passes overwrites the previous one,
                                // so the last valid one in X, Y, X, Y order wins. NaN fails every
                                // comparison and is skipped.
                                if(Bulge<0)
                                {
                                    if(Math.Abs(XPos1) > 0 && XPos1 < 0)
                                    {
                                        XPos1 = Math.Abs(XPos1);
                                        Center_x = x2-XPos1*Math.Cos(FirstPosAngle);
                                        Center_y = y2-XPos1*Math.Sin(FirstPosAngle);
                                        XY = 1;
                                    }
                                    if(Math.Abs(YPos1) > 0 && YPos1 < 0)
                                    {
                                        YPos1 = Math.Abs(YPos1);
                                        Center_x = x2-YPos1*Math.Cos(FirstPosAngle);
                                        Center_y = y2-YPos1*Math.Sin(FirstPosAngle);
                                        XY = 2;
                                    }

                                    if(Math.Abs(XNeg1) > 0 && XNeg1 < 0)
                                    {
                                        XNeg1 = Math.Abs(XNeg1);
                                        Center_x = x2-XNeg1*Math.Cos(FirstNegAngle);
                                        Center_y = y2-XNeg1*Math.Sin(FirstNegAngle);
                                        XY = 3;
                                    }

                                    if(Math.Abs(YNeg1) > 0 && YNeg1 < 0)
                                    {
                                        YNeg1 = Math.Abs(YNeg1);
                                        Center_x = x2-YNeg1*Math.Cos(FirstNegAngle);
                                        Center_y = y2-YNeg1*Math.Sin(FirstNegAngle);
                                        XY = 4;
                                    }
                                }
                                else
                                {
                                    // For a positive bulge only positive candidates count, and the
                                    // center is placed relative to the first point, with the same
                                    // last-one-wins order as above.
                                    if(Math.Abs(XPos1) > 0 && XPos1 > 0)
                                    {
                                        XPos1 = Math.Abs(XPos1);
                                        Center_x = x1-XPos1*Math.Cos(FirstPosAngle);
                                        Center_y = y1-XPos1*Math.Sin(FirstPosAngle);
                                        XY = 1;
                                    }
                                    if(Math.Abs(YPos1) > 0 && YPos1 > 0)
                                    {
                                        YPos1 = Math.Abs(YPos1);
                                        Center_x = x1-YPos1*Math.Cos(FirstPosAngle);
                                        Center_y = y1-YPos1*Math.Sin(FirstPosAngle);
                                        XY = 2;
                                    }

                                    if(Math.Abs(XNeg1) > 0 && XNeg1 > 0)
                                    {
                                        XNeg1 = Math.Abs(XNeg1);
                                        Center_x = x1-XNeg1*Math.Cos(FirstNegAngle);
                                        Center_y = y1-XNeg1*Math.Sin(FirstNegAngle);
                                        XY = 3;
                                    }

                                    if(Math.Abs(YNeg1) > 0 && YNeg1 > 0)
                                    {
                                        YNeg1 = Math.Abs(YNeg1);
                                        Center_x = x1-YNeg1*Math.Cos(FirstNegAngle);
                                        Center_y = y1-YNeg1*Math.Sin(FirstNegAngle);
                                        XY = 4;
                                    }
                                }

                                float Radius = 0;
                                float StartAngle = 0;
                                float EndAngle = 0;
                                bool DeleteArc = false;
                                // XY names the winning candidate. Its angles are converted from
                                // radians to degrees by 57.2957795 (180/π), and its value becomes
                                // the radius.
                                switch (XY)
                                {
                                    case 1:
                                        StartAngle = (float)(FirstPosAngle * 57.2957795);
                                        EndAngle = (float)(SecondPosAngle * 57.2957795);
                                        Radius = (float)XPos1;
                                        break;

                                    case 2:
                                        StartAngle = (float)(FirstPosAngle * 57.2957795);
                                        EndAngle = (float)(SecondPosAngle * 57.2957795);
                                        Radius = (float)YPos1;
                                        break;

                                    case 3:
                                        StartAngle = (float)(FirstNegAngle * 57.2957795);
                                        EndAngle = (float)(SecondNegAngle * 57.2957795);
                                        Radius = (float)XNeg1;
                                        break;

                                    case 4:
                                        StartAngle = (float)(FirstNegAngle * 57.2957795);
                                        EndAngle = (float)(SecondNegAngle * 57.2957795);
                                        Radius = (float)YNeg1;
                                        break;
                                    default:
                                        // With no valid candidate the segment produces no arc,
                                        // leaving a gap between its two vertices.
                                        DeleteArc = true;
                                        break;
                                }

                                if(DeleteArc == false)
                                {
                                    float OriginX = (float)Center_x;
                                    float OriginY = (float)Center_y;

                                    DrawArc oTmpArc = new DrawArc(OriginX,OriginY,Radius,StartAngle,EndAngle);
                                    // PolyGroup is the 1-based index of the entity, shared by
                                    // every segment of this polyline and always at least 1.
                                    // ParseToLayers flags any layer holding such a segment so it
                                    // can be exported as a polyline again.
                                    oTmpArc.PolyGroup = i+1;
                                    // Color 256 means ByLayer in DXF color numbers, so it and an
                                    // empty value take the color of the entity's layer.
                                    if(oLwPline.ColorNumber.Value.Length > 0 &&
                                        oLwPline.ColorNumber.Value != "256")
                                        oTmpArc.LineColor = MyUtility.ACI2Color(oLwPline.ColorNumber.Value);
                                    else
                                        oTmpArc.LineColor = GetLayerColor(oFile, oLwPline.LayerName.Value);

                                    // The entity's Thickness value, when present, becomes the
                                    // prime's line width.
                                    if(oLwPline.Thickness.Value.Length > 0)
                                        oTmpArc.LineWidth = Convert.ToSingle(double.Parse(oLwPline.Thickness.Value, CultureInfo.InvariantCulture));
                                    arrLines.Add(oTmpArc);
                                }
                            }
                            else
                            {
                                DrawLine oTmpLine = new DrawLine(Convert.ToSingle(oVertex1.X.Value, CultureInfo.InvariantCulture),
                                                                Convert.ToSingle(oVertex1.Y.Value, CultureInfo.InvariantCulture),
                                                                Convert.ToSingle(oVertex2.X.Value, CultureInfo.InvariantCulture),
                                                                Convert.ToSingle(oVertex2.Y.Value, CultureInfo.InvariantCulture));
                                oTmpLine.PolyGroup = i+1;
                                if(oLwPline.ColorNumber.Value.Length > 0 &&
                                    oLwPline.ColorNumber.Value != "256")
                                    oTmpLine.LineColor = MyUtility.ACI2Color(oLwPline.ColorNumber.Value);
                                else
                                    oTmpLine.LineColor = GetLayerColor(oFile, oLwPline.LayerName.Value);

                                if(oLwPline.Thickness.Value.Length > 0)
                                    oTmpLine.LineWidth = Convert.ToSingle(double.Parse(oLwPline.Thickness.Value, CultureInfo.InvariantCulture));

                                arrLines.Add(oTmpLine);
                            }
                        }

                        // All segments of this polyline go to the same layer, in vertex order.
                        foreach(object oTemp in arrLines)
                            AddToLayer(oTemp, oLwPline.LayerName.Value,alPrimes);
                        break;
                    case EEntityTypes.Line:
                        oDXFLine = (DXFLine)oEnt;
                        oLine = new DrawLine(Convert.ToSingle(oDXFLine.StartX.Value, CultureInfo.InvariantCulture),
                                            Convert.ToSingle(oDXFLine.StartY.Value, CultureInfo.InvariantCulture),
                                            Convert.ToSingle(oDXFLine.EndX.Value, CultureInfo.InvariantCulture),
                                            Convert.ToSingle(oDXFLine.EndY.Value, CultureInfo.InvariantCulture));
                        if(oDXFLine.ColorNumber.Value.Length > 0 &&
                            oDXFLine.ColorNumber.Value != "256")
                            oLine.LineColor = MyUtility.ACI2Color(oDXFLine.ColorNumber.Value);
                        else
                            oLine.LineColor = GetLayerColor(oFile, oDXFLine.LayerName.Value);

                        if(oDXFLine.Thickness.Value.Length > 0)
                            oLine.LineWidth = Convert.ToSingle(double.Parse(oDXFLine.Thickness.Value, CultureInfo.InvariantCulture));
                        // The line type value is parsed as a number into LineStyle, so a
                        // non-numeric line type makes double.Parse throw.
                        if(oDXFLine.LineType.Value.Length > 0)
                            oLine.LineStyle = Convert.ToInt16(double.Parse(oDXFLine.LineType.Value, CultureInfo.InvariantCulture));

                        AddToLayer(oLine, oDXFLine.LayerName.Value,alPrimes);
                        break;
                    case EEntityTypes.Arc:
                        oDXFArc = (DXFArc)oEnt;
                        float oStartAngle = Convert.ToSingle(oDXFArc.StartAngle.Value, CultureInfo.InvariantCulture);
                        float oEndAngle = Convert.ToSingle(oDXFArc.EndAngle.Value, CultureInfo.InvariantCulture);

                        // DXF arcs run counterclockwise. An end angle below the start is raised by
                        // whole turns, so start 350 and end 10 become an end of 370, a 20° sweep.
                        while(oEndAngle < oStartAngle)
                            oEndAngle += 360;

                        oArc = new DrawArc(Convert.ToSingle(oDXFArc.CenterX.Value, CultureInfo.InvariantCulture),
                                            Convert.ToSingle(oDXFArc.CenterY.Value, CultureInfo.InvariantCulture),
                                            Convert.ToSingle(oDXFArc.Radius.Value, CultureInfo.InvariantCulture),
                                            oStartAngle,
                                            oEndAngle);

                        if(oDXFArc.ColorNumber.Value.Length > 0 &&
                            oDXFArc.ColorNumber.Value != "256")
                            oArc.LineColor = MyUtility.ACI2Color(oDXFArc.ColorNumber.Value);
                        else
                            oArc.LineColor = GetLayerColor(oFile, oDXFArc.LayerName.Value);

                        if(oDXFArc.Thickness.Value.Length > 0)
                            oArc.LineWidth = Convert.ToSingle(double.Parse(oDXFArc.Thickness.Value, CultureInfo.InvariantCulture));
                        if(oDXFArc.LineType.Value.Length > 0)
                            oArc.LineStyle = Convert.ToInt16(double.Parse(oDXFArc.LineType.Value, CultureInfo.InvariantCulture));

                        AddToLayer(oArc, oDXFArc.LayerName.Value, alPrimes);
                        break;
                    case EEntityTypes.Circle:
                        oDXFCircle = (DXFCircle)oEnt;
                        // A circle becomes an arc from 0 to 359.9999 degrees, just short of a full
                        // turn.
                        oArc = new DrawArc(Convert.ToSingle(oDXFCircle.CenterX.Value, CultureInfo.InvariantCulture),
                                            Convert.ToSingle(oDXFCircle.CenterY.Value, CultureInfo.InvariantCulture),
                                            Convert.ToSingle(oDXFCircle.Radius.Value, CultureInfo.InvariantCulture),
                                            Convert.ToSingle(0),
                                            Convert.ToSingle(0+359.9999));

                        if(oDXFCircle.ColorNumber.Value.Length > 0 &&
                            oDXFCircle.ColorNumber.Value != "256")
                            oArc.LineColor = MyUtility.ACI2Color(oDXFCircle.ColorNumber.Value);
                        else
                            oArc.LineColor = GetLayerColor(oFile, oDXFCircle.LayerName.Value);

                        if(oDXFCircle.Thickness.Value.Length > 0)
                            oArc.LineWidth = Convert.ToSingle(double.Parse(oDXFCircle.Thickness.Value, CultureInfo.InvariantCulture));
                        if(oDXFCircle.LineType.Value.Length > 0)
                            oArc.LineStyle = Convert.ToInt16(double.Parse(oDXFCircle.LineType.Value, CultureInfo.InvariantCulture));

                        AddToLayer(oArc, oDXFCircle.LayerName.Value, alPrimes);
                        break;
                    case EEntityTypes.Text:
                    case EEntityTypes.MText:
                        oDXFText = (DXFText)oEnt;
                        oText = new DrawText();
                        // Imported text always uses the generic monospace family in regular style,
                        // whatever the DXF text style says.
                        oText.Face = new FontFamily(System.Drawing.Text.GenericFontFamilies.Monospace).ToString();
                        oText.Style = (int)FontStyle.Regular;
                        oText.X1 = Convert.ToSingle(oDXFText.X.Value, CultureInfo.InvariantCulture);
                        oText.Y1 = Convert.ToSingle(oDXFText.Y.Value, CultureInfo.InvariantCulture);
                        oText.TextToDraw = oDXFText.Text.Value;

                        if(oDXFText.Angle.Value.Length > 0)
                        {
                            // the text is angled
                            oText.Angle = (360 - Convert.ToInt32(double.Parse(oDXFText.Angle.Value, CultureInfo.InvariantCulture)));
                            oText.RotateAtCorner = true;
                        }

                        if(oDXFText.Height.Value.Length > 0)
                        {
                            oText.Size = Convert.ToSingle(oDXFText.Height.Value, CultureInfo.InvariantCulture);
                            oText.ScaleSize = true;
                        }

                        // Text color goes through ConvertToColor's short fixed table instead of
                        // ACI2Color. Numbers not in that table give Aqua.
                        if(oDXFText.ColorNumber.Value.Length > 0 &&
                            oDXFText.ColorNumber.Value != "256")
                            oText.FontColor = ConvertToColor(oDXFText.ColorNumber.Value);
                        else
                            oText.FontColor = GetLayerColor(oFile, oDXFText.LayerName.Value);

                        AddToLayer(oText, oDXFText.LayerName.Value,alPrimes);
                        break;
                    case EEntityTypes.Hatch:
                        oDXFHatch = (DXFHatch)oEnt;
                        // A solid-fill flag of 1 builds one filled region from the boundary. Any
                        // other value expands the pattern lines. An empty flag makes int.Parse
                        // throw.
                        if(int.Parse(oDXFHatch.SolidFillFlag.Value) == 1)
                        {
                            oHatch = new DrawRegion();
                            // The last vertex connects back to the first, so four vertices give
                            // four edges and a closed outline.
                            for(int vertexCount = 0; vertexCount < oDXFHatch.Vertices.Count; vertexCount++)
                            {
                                var vertex1 = oDXFHatch.Vertices[vertexCount];
                                var vertex2 = vertexCount == oDXFHatch.Vertices.Count - 1 ? oDXFHatch.Vertices[0] : oDXFHatch.Vertices[vertexCount + 1];

                                oHatch.AddLine(float.Parse(vertex1.X.Value, CultureInfo.InvariantCulture), float.Parse(vertex1.Y.Value, CultureInfo.InvariantCulture), float.Parse(vertex2.X.Value, CultureInfo.InvariantCulture), float.Parse(vertex2.Y.Value, CultureInfo.InvariantCulture));
                            }

                            // Solid hatches take both fill and outline from the layer color. The
                            // entity's own color number is not read on this path.
                            oHatch.Fill = GetLayerColor(oFile, oDXFHatch.LayerName.Value);
                            oHatch.LineColor = GetLayerColor(oFile, oDXFHatch.LayerName.Value);

                            AddToLayer(oHatch, oDXFHatch.LayerName.Value, alPrimes);
                        }
                        else
                        {
                            // For every pattern line definition, the offsets that reach the
                            // boundary are found first, and each resulting line is then cut into
                            // dashes, dots and gaps.
                            foreach(var patternLine in oDXFHatch.PatternLines)
                            {
                                foreach(PointF hatchOriginPoint in GetHatchOriginPoints(oDXFHatch.Vertices, patternLine))
                                {
                                    foreach(var hatchDrawItem in GetHatchDrawItems(oDXFHatch.Vertices, patternLine, hatchOriginPoint))
                                    {
                                        if(hatchDrawItem is DrawLine)
                                        {
                                            ((DrawLine)hatchDrawItem).LineColor = oDXFHatch.ColorNumber.Value.Length > 0 &&
                                                                                oDXFHatch.ColorNumber.Value != "256"
                                                                                ? MyUtility.ACI2Color(oDXFHatch.ColorNumber.Value)
                                                                                : GetLayerColor(oFile, oDXFHatch.LayerName.Value);

                                            if(oDXFHatch.Scale.Value.Length > 0)
                                            {
                                                ((DrawLine) hatchDrawItem).LineWidth = float.Parse(oDXFHatch.Scale.Value, CultureInfo.InvariantCulture);
                                            }
                                        }
                                        else if(hatchDrawItem is DrawRegion)
                                        {
                                            ((DrawRegion)hatchDrawItem).Fill = oDXFHatch.ColorNumber.Value.Length > 0 &&
                                                                                oDXFHatch.ColorNumber.Value != "256"
                                                                                ? MyUtility.ACI2Color(oDXFHatch.ColorNumber.Value)
                                                                                : GetLayerColor(oFile, oDXFHatch.LayerName.Value);
                                            ((DrawRegion)hatchDrawItem).LineColor = ((DrawRegion) hatchDrawItem).Fill;
                                        }

                                        AddToLayer(hatchDrawItem, oDXFHatch.LayerName.Value, alPrimes);
                                    }
                                }
                            }
                        }
                        break;
                    case EEntityTypes.Solid:
                        oDXFSolid = (DXFSolid)oEnt;
                        // Only the first three corners are read, so the region is the triangle
                        // X1→X2→X3→X1. It is filled with the layer color.
                        oHatch = new DrawRegion();
                        oHatch.AddLine(float.Parse(oDXFSolid.X1.Value, CultureInfo.InvariantCulture), float.Parse(oDXFSolid.Y1.Value, CultureInfo.InvariantCulture), float.Parse(oDXFSolid.X2.Value, CultureInfo.InvariantCulture), float.Parse(oDXFSolid.Y2.Value, CultureInfo.InvariantCulture));
                        oHatch.AddLine(float.Parse(oDXFSolid.X2.Value, CultureInfo.InvariantCulture), float.Parse(oDXFSolid.Y2.Value, CultureInfo.InvariantCulture), float.Parse(oDXFSolid.X3.Value, CultureInfo.InvariantCulture), float.Parse(oDXFSolid.Y3.Value, CultureInfo.InvariantCulture));
                        oHatch.AddLine(float.Parse(oDXFSolid.X3.Value, CultureInfo.InvariantCulture), float.Parse(oDXFSolid.Y3.Value, CultureInfo.InvariantCulture), float.Parse(oDXFSolid.X1.Value, CultureInfo.InvariantCulture), float.Parse(oDXFSolid.Y1.Value, CultureInfo.InvariantCulture));
                        oHatch.Fill = GetLayerColor(oFile, oDXFSolid.LayerName.Value);

                        AddToLayer(oHatch, oDXFSolid.LayerName.Value, alPrimes);
                        break;
                    // Entity types without a case here are ignored.
                    default:
                        break;
                }
            }
        }



        // combine layer containers into one primecontainer
        PrimeContainer oDefaultContainer = new PrimeContainer();
        foreach(LayerContainer oLayerCon in alPrimes)
            oDefaultContainer.AddLayer(oLayerCon);
        CalPrimeContainer.Add(oDefaultContainer);
        return CalPrimeContainer;
    }

    protected virtual List<PointF> GetHatchOriginPoints(List<DXFVertex> vertices, DXFPatternLine patternLine)
    {
        List<PointF> hatchOriginPoints = new List<PointF>();
        int count = 0;

        // A pattern line whose offset is zero in both directions yields no origins, and therefore
        // no lines.
        if(Math.Abs(patternLine.LineOffsetX) >= m_fLineTolerance || Math.Abs(patternLine.LineOffsetY) >= m_fLineTolerance)
        {
            // -1 walks backwards from the base point and +1 forwards. Adding 2 after the first
            // pass runs exactly these two passes.
            int directionMultiplier = -1;
            while(directionMultiplier <= 1)// search in both directions
            {
                count = 0;
                PointF originPoint = new PointF(patternLine.BasePointX, patternLine.BasePointY);
                bool hasIntersection = GetPolygonIntersections(vertices, originPoint, patternLine.LineAngle).Count > 0;
                // Stepping continues while the line still hits the boundary, and at least ten
                // steps are always taken. This lets a base point up to ten offsets outside the
                // outline reach it. The pass ends at the first miss after that.
                while(hasIntersection || count < 10)
                {
                    // The base point is visited in both directions, and this duplicate test keeps
                    // it in the list only once.
                    if(hasIntersection
                        && hatchOriginPoints.Count(point => Math.Abs(point.X - originPoint.X) <= m_fLineTolerance
                                                            && Math.Abs(point.Y - originPoint.Y) <= m_fLineTolerance) == 0)
                    {
                        hatchOriginPoints.Add(originPoint);
                    }

                    originPoint.X += directionMultiplier*patternLine.LineOffsetX;
                    originPoint.Y += directionMultiplier*patternLine.LineOffsetY;
                    count++;

                    hasIntersection = GetPolygonIntersections(vertices, originPoint, patternLine.LineAngle).Count > 0;
                }

                directionMultiplier += 2;
            }
        }

        return hatchOriginPoints;
    }

    protected virtual List<ADrawItems> GetHatchDrawItems(List<DXFVertex> vertices, DXFPatternLine patternLine, PointF lineOrigin)
    {
        // Angles outside 0..360 produce nothing. Exactly 90 and 270 use the vertical routine and
        // every other angle the general one.
        if(patternLine.LineAngle < 0 || patternLine.LineAngle > 360)
            return new List<ADrawItems>();

        if(patternLine.LineAngle == 90 || patternLine.LineAngle == 270)
            return GetHatchDrawItemsVertical(vertices, patternLine, lineOrigin);

        return GetHatchDrawItemsHorizontal(vertices, patternLine, lineOrigin);
    }

    private List<ADrawItems> GetHatchDrawItemsHorizontal(List<DXFVertex> vertices, DXFPatternLine patternLine, PointF lineOrigin)
    {
        List<ADrawItems> hatchDrawItems = new List<ADrawItems>();

        // The crossings of the hatch line with every boundary edge. Spans between successive
        // crossings alternate between inside and outside the fill.
        List<PointF> polygonIntersections = GetPolygonIntersections(vertices, lineOrigin, patternLine.LineAngle);
        // For angles between 90 and 270 the cosine is negative. This flag chooses the sign of the
        // y step in each walk.
        bool patternLineBelowBasePoint = patternLine.LineAngle > 90 && patternLine.LineAngle < 270;
        PointF originPointLeft = lineOrigin;

        // The start is inside the fill when an odd number of crossings lie on each side. For
        // example, with crossings at x = 0 and 10 and the origin at x = 4, one lies on each side,
        // so the first span is drawn; with the origin at x = -3, none lies left and the span up to
        // 0 is skipped.
        bool activeLineLeft = polygonIntersections.Count(point => point.X <= lineOrigin.X) % 2 == 1 && polygonIntersections.Count(point => point.X > lineOrigin.X) % 2 == 1;
        // The leftward walk reads the dash sequence in the opposite order to the rightward walk,
        // so both sides continue the same pattern away from the origin.
        bool reverseDashOrder = !patternLineBelowBasePoint;
        // NaN means no part of a dash is carried over. The index starts one past either end, so
        // the first call to GetHatchActiveDashLength lands on the first or the last dash.
        float currentDashLength = float.NaN;
        int currentDashIndex = reverseDashOrder ? patternLine.DashLengths.Count : -1;
        // Crossings left of the origin are taken nearest first. A crossing exactly at the origin
        // falls to the rightward walk, which uses >=.
        foreach(PointF leftIntersect in polygonIntersections.Where(point => point.X < lineOrigin.X).OrderByDescending(point => point.X))
        {
            // Without dash lengths each span is one solid line, drawn only when the span is
            // inside.
            if(patternLine.DashLengths == null || patternLine.DashLengths.Count < 1)
            {
                AddHatchDrawItem(hatchDrawItems, originPointLeft, leftIntersect, 1, activeLineLeft);
            }
            else
            {
                PointF currentLinePoint1 = originPointLeft;
                PointF currentLinePoint2 = originPointLeft;
                while(currentLinePoint2.X > leftIntersect.X)
                {
                    float activeDashLength = GetHatchActiveDashLength(patternLine, reverseDashOrder, ref currentDashLength, ref currentDashIndex);
                    // A dash advances x by |cos(angle)·length| and y by sin(angle)·|length|. For
                    // example, a dash of 2 at 45° moves about 1.414 in each axis. A negative
                    // length is a gap and zero is a dot, as in DXF patterns.
                    currentLinePoint2.X = currentLinePoint1.X - Math.Abs((float)Math.Cos(patternLine.LineAngle*(Math.PI/180))*activeDashLength);
                    currentLinePoint2.Y = patternLineBelowBasePoint
                                            ? currentLinePoint1.Y + ((float)Math.Sin(patternLine.LineAngle*(Math.PI/180))*Math.Abs(activeDashLength))
                                            : currentLinePoint1.Y - ((float)Math.Sin(patternLine.LineAngle*(Math.PI/180))*Math.Abs(activeDashLength));

                    // A dash that overshoots the crossing is cut there, and its unused length is
                    // kept with the dash's sign so the next span resumes mid-dash. For example,
                    // walking left from x = 9 with a dash of 2 at 0° and a crossing at 8, the dash
                    // ends at 8 and 1 carries over.
                    if(currentLinePoint2.X < leftIntersect.X)
                    {
                        currentDashLength = Math.Abs((currentLinePoint2.X - leftIntersect.X)/(float)Math.Cos(patternLine.LineAngle*(Math.PI/180)));
                        if(activeDashLength < 0)
                        {
                            currentDashLength *= -1;
                        }

                        currentLinePoint2 = leftIntersect;
                    }

                    AddHatchDrawItem(hatchDrawItems, currentLinePoint1, currentLinePoint2, activeDashLength, activeLineLeft);
                    currentLinePoint1 = currentLinePoint2;
                }
            }

            // Each crossing passed flips between inside and outside. A crossing equal to the
            // current start, such as one at the origin, does not flip it.
            if(!originPointLeft.Equals(leftIntersect))
            {
                activeLineLeft = !activeLineLeft;
            }

            originPointLeft = leftIntersect;
        }

        // The rightward walk starts from the origin again, with its own inside test, a fresh
        // carried length and the opposite dash order.
        PointF originPointRight = lineOrigin;
        bool activeLineRight = polygonIntersections.Count(point => point.X <= lineOrigin.X) % 2 == 1 && polygonIntersections.Count(point => point.X > lineOrigin.X) % 2 == 1;
        reverseDashOrder = patternLineBelowBasePoint;
        currentDashLength = float.NaN;
        currentDashIndex = reverseDashOrder ? patternLine.DashLengths.Count : -1;
        foreach(PointF rightIntersect in polygonIntersections.Where(point => point.X >= lineOrigin.X).OrderBy(point => point.X))
        {
            if(patternLine.DashLengths == null || patternLine.DashLengths.Count < 1)
            {
                AddHatchDrawItem(hatchDrawItems, originPointRight, rightIntersect, 1, activeLineRight);
            }
            else
            {
                PointF currentLinePoint1 = originPointRight;
                PointF currentLinePoint2 = originPointRight;
                while(currentLinePoint2.X < rightIntersect.X)
                {
                    float activeDashLength = GetHatchActiveDashLength(patternLine, reverseDashOrder, ref currentDashLength, ref currentDashIndex);
                    currentLinePoint2.X = currentLinePoint1.X + Math.Abs((float)Math.Cos(patternLine.LineAngle * (Math.PI/180)) * activeDashLength);
                    currentLinePoint2.Y = patternLineBelowBasePoint
                                            ? currentLinePoint1.Y - ((float)Math.Sin(patternLine.LineAngle * (Math.PI/180)) * Math.Abs(activeDashLength))
                                            : currentLinePoint1.Y + ((float)Math.Sin(patternLine.LineAngle * (Math.PI/180)) * Math.Abs(activeDashLength));

                    if(currentLinePoint2.X > rightIntersect.X)
                    {
                        currentDashLength = Math.Abs((currentLinePoint2.X - rightIntersect.X)/(float)Math.Cos(patternLine.LineAngle*(Math.PI/180)));
                        if(activeDashLength < 0)
                        {
                            currentDashLength *= -1;
                        }

                        currentLinePoint2 = rightIntersect;
                    }

                    AddHatchDrawItem(hatchDrawItems, currentLinePoint1, currentLinePoint2, activeDashLength, activeLineRight);
                    currentLinePoint1 = currentLinePoint2;
                }
            }

            if(!originPointRight.Equals(rightIntersect))
            {
                activeLineRight = !activeLineRight;
            }

            originPointRight = rightIntersect;
        }

        return hatchDrawItems;
    }

    private List<ADrawItems> GetHatchDrawItemsVertical(List<DXFVertex> vertices, DXFPatternLine patternLine, PointF lineOrigin)
    {
        List<ADrawItems> hatchDrawItems = new List<ADrawItems>();

        List<PointF> polygonIntersections = GetPolygonIntersections(vertices, lineOrigin, patternLine.LineAngle);
        // Only 90 and 270 reach this routine, so this is true only for 270.
        bool patternLineRightOfBasePoint = patternLine.LineAngle > 180;
        PointF originPointLeft = lineOrigin;

        // Same logic as the general routine, but crossings are ordered and counted by Y.
        bool activeLineLeft = polygonIntersections.Count(point => point.Y <= lineOrigin.Y) % 2 == 1 && polygonIntersections.Count(point => point.Y > lineOrigin.Y) % 2 == 1;
        bool reverseDashOrder = !patternLineRightOfBasePoint;
        float currentDashLength = float.NaN;
        int currentDashIndex = reverseDashOrder ? patternLine.DashLengths.Count : -1;
        foreach(PointF topIntersect in polygonIntersections.Where(point => point.Y < lineOrigin.Y).OrderByDescending(point => point.Y))
        {
            if(patternLine.DashLengths == null || patternLine.DashLengths.Count < 1)
            {
                AddHatchDrawItem(hatchDrawItems, originPointLeft, topIntersect, 1, activeLineLeft);
            }
            else
            {
                PointF currentLinePoint1 = originPointLeft;
                PointF currentLinePoint2 = originPointLeft;
                while(currentLinePoint2.Y > topIntersect.Y)
                {
                    float activeDashLength = GetHatchActiveDashLength(patternLine, reverseDashOrder, ref currentDashLength, ref currentDashIndex);
                    // At 90° or 270° the cosine is practically zero, so each dash moves along Y by
                    // the full sine of its length.
                    currentLinePoint2.X = currentLinePoint1.X - Math.Abs((float)Math.Cos(patternLine.LineAngle * (Math.PI/180)) * activeDashLength);
                    currentLinePoint2.Y = patternLineRightOfBasePoint
                                            ? currentLinePoint1.Y + ((float)Math.Sin(patternLine.LineAngle * (Math.PI/180)) * Math.Abs(activeDashLength))
                                            : currentLinePoint1.Y - ((float)Math.Sin(patternLine.LineAngle * (Math.PI/180)) * Math.Abs(activeDashLength));

                    if(currentLinePoint2.Y < topIntersect.Y)
                    {
                        // With a vertical line the unused part of a clipped dash is just the
                        // remaining Y distance.
                        currentDashLength = Math.Abs(currentLinePoint2.Y - topIntersect.Y);
                        if(activeDashLength < 0)
                        {
                            currentDashLength *= -1;
                        }

                        currentLinePoint2 = topIntersect;
                    }

                    AddHatchDrawItem(hatchDrawItems, currentLinePoint1, currentLinePoint2, activeDashLength, activeLineLeft);
                    currentLinePoint1 = currentLinePoint2;
                }
            }

            if(!originPointLeft.Equals(topIntersect))
            {
                activeLineLeft = !activeLineLeft;
            }

            originPointLeft = topIntersect;
        }

        // The second walk, over crossings with Y at or above the origin, mirrors the first one
        // with a fresh state.
        PointF originPointRight = lineOrigin;
        bool activeLineRight = polygonIntersections.Count(point => point.Y <= lineOrigin.Y) % 2 == 1 && polygonIntersections.Count(point => point.Y > lineOrigin.Y) % 2 == 1;
        reverseDashOrder = patternLineRightOfBasePoint;
        currentDashLength = float.NaN;
        currentDashIndex = reverseDashOrder ? patternLine.DashLengths.Count : -1;
        foreach(PointF bottomIntersect in polygonIntersections.Where(point => point.Y >= lineOrigin.Y).OrderBy(point => point.Y))
        {
            if(patternLine.DashLengths == null || patternLine.DashLengths.Count < 1)
            {
                AddHatchDrawItem(hatchDrawItems, originPointRight, bottomIntersect, 1, activeLineRight);
            }
            else
            {
                PointF currentLinePoint1 = originPointRight;
                PointF currentLinePoint2 = originPointRight;
                while(currentLinePoint2.Y < bottomIntersect.Y)
                {
                    float activeDashLength = GetHatchActiveDashLength(patternLine, reverseDashOrder, ref currentDashLength, ref currentDashIndex);
                    currentLinePoint2.X = currentLinePoint1.X + Math.Abs((float)Math.Cos(patternLine.LineAngle * (Math.PI/180)) * activeDashLength);
                    currentLinePoint2.Y = patternLineRightOfBasePoint
                                            ? currentLinePoint1.Y - ((float)Math.Sin(patternLine.LineAngle * (Math.PI/180)) * Math.Abs(activeDashLength))
                                            : currentLinePoint1.Y + ((float)Math.Sin(patternLine.LineAngle * (Math.PI/180)) * Math.Abs(activeDashLength));

                    if(currentLinePoint2.Y > bottomIntersect.Y)
                    {
                        currentDashLength = Math.Abs(currentLinePoint2.Y - bottomIntersect.Y);
                        if(activeDashLength < 0)
                        {
                            currentDashLength *= -1;
                        }

                        currentLinePoint2 = bottomIntersect;
                    }

                    AddHatchDrawItem(hatchDrawItems, currentLinePoint1, currentLinePoint2, activeDashLength, activeLineRight);
                    currentLinePoint1 = currentLinePoint2;
                }
            }

            if(!originPointRight.Equals(bottomIntersect))
            {
                activeLineRight = !activeLineRight;
            }

            originPointRight = bottomIntersect;
        }

        return hatchDrawItems;
    }

    private float GetHatchActiveDashLength(DXFPatternLine patternLine, bool reverseDashOrder, ref float currentDashLength, ref int currentDashIndex)
    {
        float activeDashLength;
        // A carried remainder is returned once and cleared, without moving the index, so the next
        // call continues with the dash that follows the one that was cut.
        if(float.IsNaN(currentDashLength))
        {
            // The index cycles with wraparound. For dashes [0.5, -0.25] read forward it goes
            // -1→0→1→0, giving 0.5, -0.25, 0.5. Read in reverse from Count = 2 it goes 2→1→0→1,
            // giving -0.25, 0.5, -0.25.
            if(!reverseDashOrder)
            {
                currentDashIndex++;
                if(currentDashIndex > patternLine.DashLengths.Count - 1)
                {
                    currentDashIndex = 0;
                }
            }
            else
            {
                currentDashIndex--;
                if(currentDashIndex < 0)
                {
                    currentDashIndex = patternLine.DashLengths.Count - 1;
                }
            }
            activeDashLength = patternLine.DashLengths[currentDashIndex];
        }
        else
        {
            activeDashLength = currentDashLength;
            currentDashLength = float.NaN;
        }

        return activeDashLength;
    }

    private void AddHatchDrawItem(List<ADrawItems> drawItems, PointF dashStartPoint, PointF dashEndPoint, float activeDashLength, bool lineActive)
    {
        // Nothing is added for spans outside the fill or for gaps (negative lengths).
        if(lineActive && activeDashLength >= 0)
        {
            if(activeDashLength == 0)
            {
                // A zero-length dash becomes a tiny filled circle, radius 0.0025, at the dash
                // start.
                DrawRegion dashDot = new DrawRegion();
                dashDot.AddArc(dashStartPoint.X, dashStartPoint.Y, .0025f, 0, 360);
                drawItems.Add(dashDot);
            }
            else
            {
                // Created white; the hatch branch of ParseLayersAndEntities replaces the color
                // afterwards.
                drawItems.Add(new DrawLine(dashStartPoint.X, dashStartPoint.Y, dashEndPoint.X, dashEndPoint.Y, 1, Color.White, 1));
            }
        }
    }

    protected virtual List<PointF> GetPolygonIntersections(List<DXFVertex> vertices, PointF originPoint, float angle)
    {
        List<PointF> intersections = new List<PointF>();
        for(int i = 0; i < vertices.Count; i++)
        {
            DXFVertex vertex1 = vertices[i];
            // The last vertex pairs with the first, treating the boundary as closed.
            DXFVertex vertex2 = i == vertices.Count - 1 ? vertices[0] : vertices[i + 1];

            // find intersections between drawn lines and line of interest starting from originPoint
            PointF intersection = new PointF(float.NaN, float.NaN);
            // When the tangent is NaN, the hatch line is tested as a vertical segment at the
            // origin's X that spans the edge's Y range.
            if(double.IsNaN(Math.Tan(angle*(Math.PI/180))))
            {
                intersection = GetLineIntersection(new PointF(float.Parse(vertex1.X.Value, CultureInfo.InvariantCulture), float.Parse(vertex1.Y.Value, CultureInfo.InvariantCulture)), new PointF(float.Parse(vertex2.X.Value, CultureInfo.InvariantCulture), float.Parse(vertex2.Y.Value, CultureInfo.InvariantCulture)),
                                                    new PointF(originPoint.X, Math.Min(float.Parse(vertex1.Y.Value, CultureInfo.InvariantCulture), float.Parse(vertex2.Y.Value, CultureInfo.InvariantCulture))), new PointF(originPoint.X, Math.Max(float.Parse(vertex1.Y.Value, CultureInfo.InvariantCulture), float.Parse(vertex2.Y.Value, CultureInfo.InvariantCulture))));
            }
            else
            {
                // The hatch line is cut off at the x of the edge's first vertex. If that misses,
                // it is retried at the x of the second vertex. Between the two cut-offs, any
                // crossing inside the edge's x range is reached whichever side of the edge the
                // origin lies on.
                intersection = GetLineIntersection(new PointF(float.Parse(vertex1.X.Value, CultureInfo.InvariantCulture), float.Parse(vertex1.Y.Value, CultureInfo.InvariantCulture)), new PointF(float.Parse(vertex2.X.Value, CultureInfo.InvariantCulture), float.Parse(vertex2.Y.Value, CultureInfo.InvariantCulture)),
                                                    new PointF(originPoint.X, originPoint.Y), new PointF(float.Parse(vertex1.X.Value, CultureInfo.InvariantCulture), originPoint.Y + ((float)Math.Tan(angle*(Math.PI/180))*(float.Parse(vertex1.X.Value, CultureInfo.InvariantCulture) - originPoint.X))));
                // Unlike ==, float.Equals returns true for NaN, so this detects the
                // no-intersection result.
                if(intersection.X.Equals(float.NaN))
                {
                    if(intersection.Y.Equals(float.NaN))
                    {
                        intersection = GetLineIntersection(new PointF(float.Parse(vertex1.X.Value, CultureInfo.InvariantCulture), float.Parse(vertex1.Y.Value, CultureInfo.InvariantCulture)), new PointF(float.Parse(vertex2.X.Value, CultureInfo.InvariantCulture), float.Parse(vertex2.Y.Value, CultureInfo.InvariantCulture)),
                                                            new PointF(originPoint.X, originPoint.Y), new PointF(float.Parse(vertex2.X.Value, CultureInfo.InvariantCulture), originPoint.Y + ((float)Math.Tan(angle*(Math.PI/180))*(float.Parse(vertex2.X.Value, CultureInfo.InvariantCulture) - originPoint.X))));
                    }
                }
            }

            // make sure intersection is a new intersection
            if(!intersection.X.Equals(float.NaN) && !intersection.Y.Equals(float.NaN) && intersections.Count(point => Math.Abs(point.X - intersection.X) <= m_fLineTolerance && Math.Abs(point.Y - intersection.Y) <= m_fLineTolerance) == 0)
            {
                intersections.Add(intersection);
            }
        }

        return intersections;
    }

    protected virtual PointF GetLineIntersection(PointF startPoint1, PointF endPoint1, PointF startPoint2, PointF endPoint2)
	{
        // The cross product of the two direction vectors. Near zero means the segments are
        // parallel or collinear.
        var denominator = ((endPoint1.X - startPoint1.X) * (endPoint2.Y - startPoint2.Y)) - ((endPoint1.Y - startPoint1.Y) * (endPoint2.X - startPoint2.X));

        //Line Segments are collinear or Parallel. Only true if they touch, regardless of angle.
        if(Math.Abs(denominator) < m_fLineTolerance)
        {
	        // In the parallel case a point is returned only when the second segment has shrunk to
	        // a single point that lies on the first. Otherwise the result is NaN.
	        if(Math.Abs(startPoint2.X-endPoint2.X) <= m_fLineTolerance
                && Math.Abs(startPoint2.Y-endPoint2.Y) <= m_fLineTolerance)
             {
	            // For a vertical first segment at the point's X, the point must lie within its Y
	            // range.
	            if(Math.Abs(startPoint1.X-endPoint1.X) <= m_fLineTolerance && Math.Abs(startPoint2.X - startPoint1.X) <= m_fLineTolerance)//Lines are vertical
                {
	                if(startPoint2.Y-Math.Min(startPoint1.Y, endPoint1.Y) >= -m_fLineTolerance
                        && Math.Max(startPoint1.Y, endPoint1.Y)-startPoint2.Y >= -m_fLineTolerance)
                    {
                        return startPoint2;
	                }
	            }
	            else
                {
                    // A point on either endpoint of the first segment counts at once.
                    if((Math.Abs(startPoint2.X-startPoint1.X) <= m_fLineTolerance
                        && Math.Abs(startPoint2.Y-startPoint1.Y) <= m_fLineTolerance)
                        || (Math.Abs(startPoint2.X-endPoint1.X) <= m_fLineTolerance
                            && Math.Abs(startPoint2.Y-endPoint1.Y) <= m_fLineTolerance))
                    {
                        return startPoint2;
	                }
                    // Otherwise the slopes from each end of the first segment to the point must
                    // agree, and the point must lie inside the segment's bounding box.
                    if(Math.Abs(((startPoint2.Y-startPoint1.Y)/(startPoint2.X-startPoint1.X))-((endPoint2.Y-endPoint1.Y)/(endPoint2.X-endPoint1.X))) <= m_fLineTolerance
                        && startPoint2.Y-Math.Min(startPoint1.Y, endPoint1.Y) >= -m_fLineTolerance
                        && Math.Max(startPoint1.Y, endPoint1.Y)-startPoint2.Y >= -m_fLineTolerance
                        && startPoint2.X-Math.Min(startPoint1.X, endPoint1.X) >= -m_fLineTolerance
                        && Math.Max(startPoint1.X, endPoint1.X)-startPoint2.X >= -m_fLineTolerance)
                        {
		                return startPoint2;
	                }
	            }
	        }
	        return new PointF(float.NaN, float.NaN);
	    }

	    // Lines are not parallel
        //t = (Ya - Yc) * (Xd - Xc) - (Xa - Xc) * (Yd - Yc)/d
	    var df = ((startPoint1.Y - startPoint2.Y) * (endPoint2.X - startPoint2.X)) - ((startPoint1.X - startPoint2.X) * (endPoint2.Y - startPoint2.Y));
	    float t = df/denominator;
        //u = (Ya - Yc) * (Xb - Xa) - (Xa - Xc) * (Yb - Ya)/d
        float u = (((startPoint1.Y - startPoint2.Y) * (endPoint1.X - startPoint1.X)) - ((startPoint1.X - startPoint2.X) * (endPoint1.Y - startPoint1.Y))) / denominator;
	    if(t < -m_fLineTolerance || t-1 > m_fLineTolerance || u < -m_fLineTolerance || u-1 > m_fLineTolerance)
        {
	        return new PointF(float.NaN, float.NaN);
	    }

	    // Intersection Point
	    return new PointF(startPoint1.X + (t*(endPoint1.X - startPoint1.X)), startPoint1.Y + (t*(endPoint1.Y - startPoint1.Y)));
    }

    protected virtual void AddToLayer(object oPrime, string sLayerName, ArrayList alLayers)
    {
        // Matches names exactly and case-sensitively, adding to the first match only. Without a
        // match the prime is discarded with no error.
        foreach(LayerContainer oLayerCon in alLayers)
            if(oLayerCon.sLayerName.Equals(sLayerName))
            {
                oLayerCon.AddPrime(oPrime);
                return;
            }
    }

    protected virtual Color GetLayerColor(DXFFile oDxfFile, string layerName)
    {
        // Falls back to color number 7. Otherwise it uses the first table layer with this name
        // that has a non-empty color.
        string sColor = 7.ToString();
        ArrayList alLayers = oDxfFile.TablesSection.Layers;
        for(int i = 0; i < alLayers.Count; i++)
            if(((Layer)alLayers[i]).Name.Value == layerName
                && ((Layer)alLayers[i]).ColorNumber.Value.Length > 0)
            {
                sColor = ((Layer)alLayers[i]).ColorNumber.Value;
                break;
            }

        return MyUtility.ACI2Color(sColor);
    }

    /// <summary>
    /// attempts to compare a prime to the specified radius; returns the index
    /// of the corner point that did NOT match and sets the corners value to the match
    /// return value = -1 (no matches found)
    /// return value = 0 (one corner matched)
    /// return value = 1 (2 corners matched)
    /// </summary>
    /// <param name="oPrime"></param>
    /// <param name="r"></param>
    protected virtual int ComparePrime(object oPrime, double r)
    {
        // Tests the prime's endpoints against the open ends of the current piece, within distance
        // r, and stops at the first hit. The touched end moves to the prime's other endpoint. A
        // return of 1 means that other endpoint also reaches the remaining end, closing the loop.
        // Primes that are neither lines nor arcs are compared as two points at (0,0).
        PointF p1 = new PointF(0f,0f);
        PointF p2 = new PointF(0f,0f);
        if(oPrime is DrawLine)
        {
            p1 = new PointF(((DrawLine)oPrime).X1, ((DrawLine)oPrime).Y1);
            p2 = new PointF(((DrawLine)oPrime).X2, ((DrawLine)oPrime).Y2);
        }
        else if(oPrime is DrawArc)
        {
            p1 = new PointF(((DrawArc)oPrime).X1, ((DrawArc)oPrime).Y1);
            p2 = new PointF(((DrawArc)oPrime).X2, ((DrawArc)oPrime).Y2);
        }

        int retIndex = -1;
        // compare prime p1
        if(Math.Sqrt(Math.Pow(corners[0]-p1.X,2) + Math.Pow(corners[1]-p1.Y,2)) < r)
        {
            retIndex = 0;
            corners[0] = p2.X;
            corners[1] = p2.Y;
            if(Math.Sqrt(Math.Pow(corners[2]-p2.X,2) + Math.Pow(corners[3]-p2.Y,2)) < r)
            {
                retIndex = 1;
            }
        }
        else if(Math.Sqrt(Math.Pow(corners[0]-p2.X,2) + Math.Pow(corners[1]-p2.Y,2)) < r)
        {
            retIndex = 0;
            corners[0] = p1.X;
            corners[1] = p1.Y;
            if(Math.Sqrt(Math.Pow(corners[2]-p1.X,2) + Math.Pow(corners[3]-p1.Y,2)) < r)
            {
                retIndex = 1;
            }
        }
        else if(Math.Sqrt(Math.Pow(corners[2]-p1.X,2) + Math.Pow(corners[3]-p1.Y,2)) < r)
        {
            retIndex = 0;
            corners[2] = p2.X;
            corners[3] = p2.Y;
            if(Math.Sqrt(Math.Pow(corners[0]-p2.X,2) + Math.Pow(corners[1]-p2.Y,2)) < r)
            {
                retIndex = 1;
            }
        }
        else if(Math.Sqrt(Math.Pow(corners[2]-p2.X,2) + Math.Pow(corners[3]-p2.Y,2)) < r)
        {
            retIndex = 0;
            corners[2] = p1.X;
            corners[3] = p1.Y;
            if(Math.Sqrt(Math.Pow(corners[0]-p1.X,2) + Math.Pow(corners[1]-p1.Y,2)) < r)
            {
                retIndex = 1;
            }
        }

        if(retIndex >= 0)
        {
            cornersBackup = corners;
        }

        return retIndex;
    }

    public virtual void RenderDFXDrawingToLayers(StreamReader reader, ref ArrayList newPrimes, bool WarnIfNotConnected)
    {
        ArrayList alPrimes = RenderDXFDrawing(reader);
        // Uses a fixed tolerance of 0.009 and moves the result to zero. Open glass pieces are not
        // kept, and containers get an empty name.
        newPrimes = ParseToLayers(alPrimes, 0.009, WarnIfNotConnected, true, false, "");
    }

    public virtual void RenderDFXDrawingToLayers(string sDXF, ref ArrayList newPrimes, bool WarnIfNotConnected)
    {
        ArrayList alPrimes = RenderDXFDrawing(sDXF);
        newPrimes = ParseToLayers(alPrimes, 0.009, WarnIfNotConnected, true, false, "");
    }

    /// <summary>
    /// Takes a filled primecontainer's list of primes and moves them to
    /// layers if they are determined to be closed areas by the PrimeHelper.
    /// The layer container already has a sLayerName property set from the
    /// RenderDXFDrawing method that determines layer information from
    /// the Layers section of a dxf
    /// </summary>
    public virtual ArrayList ParseToLayers(ArrayList alPrimes, double Tolerance, bool WarnIfNotConnected,
                                            bool AdjustStartPointToZero, bool SaveNotConnected,
                                            string DefaultLayerName)
    {
        ArrayList retPrimes = new ArrayList();

        // Only the first container of alPrimes is processed; any others are ignored. An empty list
        // or a first container without layers gives an empty result.
        if(alPrimes.Count <= 0)
            return retPrimes;

        if(((PrimeContainer)alPrimes[0]).oLayers.Count <= 0)
            return retPrimes;

        // this tolerance value is for determining absolute points
        double m_dTolerance = Tolerance;

        // set these regular expressions up to parse glass layers
        Regex reC = new Regex("cluster", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex reA = new Regex("caming", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex reT = new Regex("text", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex reB = new Regex("box", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex reH = new Regex("channel", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex reM = new Regex("spacer", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex reBack = new Regex("backer", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex reG = new Regex("glass", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex reGRV = new Regex("(GRV)", RegexOptions.IgnoreCase);
        Regex reMisc = new Regex("(MISC)", RegexOptions.IgnoreCase|RegexOptions.IgnorePatternWhitespace);
        Regex reUtype = new Regex("(UTYPE)", RegexOptions.IgnoreCase);

        LayerContainer oTempLayer = new LayerContainer();
        ArrayList oTextPrimes = new ArrayList();
        bool isLeaded = false;
        int count = 1;

        // move things around so that the start of the primes are at 0,0
        if(AdjustStartPointToZero)
            PrimeHelper.ZeroStartPoint(ref alPrimes);

        // look at each layer and remove any that are unwanted and move things
        // to other layers if different length/radius glass is specified
        for(int i = 0; i < ((PrimeContainer)alPrimes[0]).oLayers.Count; i++)
        {
            if(i < 0)
                i = 0;

            PrimeContainer oPrC = (PrimeContainer)alPrimes[0];
            if(oPrC.oLayers.Count > 0)
            {
                LayerContainer oLayer = (LayerContainer)oPrC.oLayers[i];

                if(!reT.IsMatch(oLayer.sLayerName)
                    && !reA.IsMatch(oLayer.sLayerName)
                    && !reB.IsMatch(oLayer.sLayerName)
                    && !reH.IsMatch(oLayer.sLayerName)
                    && !reC.IsMatch(oLayer.sLayerName)
                    && !reM.IsMatch(oLayer.sLayerName)
                    && !reBack.IsMatch(oLayer.sLayerName)
                    && !reG.IsMatch(oLayer.sLayerName)
                    && !reGRV.IsMatch(oLayer.sLayerName)
                    && !reMisc.IsMatch(oLayer.sLayerName)
                    && !reUtype.IsMatch(oLayer.sLayerName))
                {
                    ((PrimeContainer)alPrimes[0]).oLayers.RemoveAt(i--);
                }
                else
                {
                    ArrayList oPrimes = oLayer.oPrimes;
                    int oCount = oPrimes.Count;

                    // Every kept layer gets its own new container in retPrimes. Containers that
                    // end up empty are removed at the end.
                    PrimeContainer oTempContainer = new PrimeContainer();

                    // give the container a name
                    oTempContainer.sName = DefaultLayerName;
                    // bound the container using limits for all the primes
                    oTempContainer.Limits = ((PrimeContainer)alPrimes[0]).Limits;

                    retPrimes.Add(oTempContainer);

                    oTempLayer = new LayerContainer();

                    // Layers that are not glass are moved whole and unchanged.
                    if(!reG.IsMatch(oLayer.sLayerName))
                    {
                        oTempLayer = oLayer;
                        oTempContainer.AddLayer(oTempLayer);
                        ((PrimeContainer)alPrimes[0]).oLayers.RemoveAt(i--);
                    }
                    else
                    {
                        bool keepGoing = true;
                        // var to increment naming of a glass piece
                        int glassCnt = 0;
                        // Each iteration either starts a new piece or goes on growing the current
                        // one. There are at most as many iterations as the layer had primes, and
                        // the loop ends early once all primes are used.
                        for(int j = 0; j < oCount; j++)
                        {
                            if(keepGoing)
                            {
                                if(WarnIfNotConnected
                                    && oTempContainer.oLayers.Count > 0)// check layers in container being formed
                                {
                                    LayerContainer oTestLayer = (LayerContainer)oTempContainer.oLayers[oTempContainer.oLayers.Count-1];
                                    // With warnings on, a finished piece of fewer than two primes
                                    // is removed. The continue keeps keepGoing true, so the
                                    // following iteration checks the new last piece.
                                    if(oTestLayer.oPrimes.Count < 2)
                                    {
                                        oTempContainer.oLayers.RemoveAt(oTempContainer.oLayers.Count-1);
                                        continue;
                                    }

                                    // test if the glass is closed
                                    int testIndex = 0;
                                    // An open piece is cloned into its own container, "NOT
                                    // CONNECTED n", and its layer is renamed "Glass Not Connected
                                    // n", both with the same n. The rename also applies to the
                                    // layer still held in oTempContainer, since it is the same
                                    // object.
                                    if(!PrimeHelper.IsClosedArea(oTestLayer.oPrimes, m_dTolerance, out testIndex))
                                    {
                                        isLeaded = true;

                                        PrimeContainer tempContainer = new PrimeContainer();
                                        tempContainer.sName = "NOT CONNECTED " + count;
                                        // bound the container using limits for all the primes
                                        tempContainer.Limits = oTempContainer.Limits;
                                        // change the layer so that custom colors can be applied
                                        // to only these primes
                                        oTestLayer.sLayerName = "Glass Not Connected " + (count++);
                                        tempContainer.AddLayer(oTestLayer);
                                        retPrimes.Add(tempContainer.GetClone());
                                    }
                                }

                                keepGoing = false;

                                LayerContainer oNewLayer = new LayerContainer();
                                // Pieces are numbered after their layer, for example "Glass_1",
                                // "Glass_2".
                                oNewLayer.sLayerName = oLayer.sLayerName + "_" + ( ++glassCnt);
                                oNewLayer.color = oLayer.color;
                                oTempLayer = oNewLayer;

                                // test if this specified glass should be separated into
                                // pieces, if not, just assume they are all one piece of glass
                                for(int k = 0; k < oPrimes.Count && oNewLayer.oPrimes.Count < 1; k++)
                                {
                                    switch(oPrimes[k].GetType().ToString())
                                    {
                                        case "DorroTo.RenderControl.Primes.DrawLine":
                                            corners[0] = ((DrawLine)oPrimes[k]).X1;
                                            corners[1] = ((DrawLine)oPrimes[k]).Y1;
                                            corners[2] = ((DrawLine)oPrimes[k]).X2;
                                            corners[3] = ((DrawLine)oPrimes[k]).Y2;
                                            oNewLayer.AddPrime(oPrimes[k]);
                                            oPrimes.RemoveAt(k--);
                                            break;
                                        case "DorroTo.RenderControl.Primes.DrawArc":
                                            corners[0] = ((DrawArc)oPrimes[k]).X1;
                                            corners[1] = ((DrawArc)oPrimes[k]).Y1;
                                            corners[2] = ((DrawArc)oPrimes[k]).X2;
                                            corners[3] = ((DrawArc)oPrimes[k]).Y2;
                                            oNewLayer.AddPrime(oPrimes[k]);
                                            oPrimes.RemoveAt(k--);
                                            break;
                                        case "DorroTo.RenderControl.Primes.DrawText":
                                            oTextPrimes.Add(oPrimes[k]);
                                            oPrimes.RemoveAt(k--);
                                            break;
                                    }
                                }
                            }

                            bool newLayerForced = false;
                            // A single pass attaches every prime that touches an open end.
                            // Zero-length lines and arcs are discarded. A result of 1 closes the
                            // piece: it joins the container and the next iteration starts a new
                            // one.
                            for(int k = 0; k < oPrimes.Count; k++)
                            {
                                int result = -1;
                                if(oPrimes[k] is DrawLine)
                                {
                                    if(((DrawLine)oPrimes[k]).Length > 0)
                                        result = ComparePrime(oPrimes[k], m_dTolerance);
                                    else
                                        oPrimes.RemoveAt(k--);
                                }
                                else if(oPrimes[k] is DrawArc)
                                {
                                    if(((DrawArc)oPrimes[k]).Length > 0)
                                        result = ComparePrime(oPrimes[k], m_dTolerance);
                                    else
                                        oPrimes.RemoveAt(k--);
                                }
                                else if(oPrimes[k] is DrawText)
                                {
                                    oTextPrimes.Add(oPrimes[k]);
                                    oPrimes.RemoveAt(k--);
                                }

                                if(result >= 0)
                                {
                                    oTempLayer.AddPrime(oPrimes[k]);
                                    oPrimes.RemoveAt(k--);
                                    newLayerForced = true;

                                    if(result == 1)
                                    {
                                        keepGoing = true;
                                        oTempContainer.AddLayer(oTempLayer);
                                        break;
                                    }
                                }
                            }

                            // A pass that attached nothing while primes remain leaves the piece
                            // open. With SaveNotConnected it is kept and a new piece starts.
                            // Without it, later passes find nothing either, so the open piece and
                            // the leftover primes do not reach the result.
                            if(!newLayerForced && oPrimes.Count > 0)
                            {
                                // make sure no trailing portions of the glass are lost
                                // do NOT always save glass because if we aren't
                                // grouping into polygons (GlassLayerDraw function)
                                // then lines that don't connect are added as new glass layers
                                if(SaveNotConnected)
                                {
                                    keepGoing = true;
                                    oTempContainer.AddLayer(oTempLayer);
                                }
                            }

                            if(oPrimes.Count == 0)
                                break;
                        }
                    }
                }
            }
        }

        // add a warning to users if the glass wasn't connected
        if(isLeaded)
        {
            // Shown once, after all layers, if any open piece was found; it is modal and needs a
            // UI context.
            MessageBox.Show(RenderControlResources.Strings.WARNING +
                            RenderControlResources.Strings.ThereSAtLeastOneHangingLineOr +
                            RenderControlResources.Strings.MoreThanTwoLinesOnTopOfEachOther);
        }


        // sort based on x values and secondly in y value
        PrimeHelper.SortLayers(ref retPrimes, true);

        // flag layers holding polyline primes to be saved as polylines
        foreach(PrimeContainer oPrC in retPrimes)
        {
            // One line or arc with a positive PolyGroup flags the whole layer for polyline export,
            // and the scan of that layer stops there. Type names are compared exactly, so
            // subclasses are not checked.
            foreach(LayerContainer oLyr in oPrC.oLayers)
            {
                for(int i = 0; i < oLyr.oPrimes.Count; i++)
                {
                    bool breakLoop = false;
                    switch(oLyr.oPrimes[i].GetType().ToString())
                    {
                        case "DorroTo.RenderControl.Primes.DrawLine":
                            if(((DrawLine)oLyr.oPrimes[i]).PolyGroup > 0)
                            {
                                oLyr.bSaveAsPoly = true;
                                breakLoop = true;
                            }
                            break;
                        case "DorroTo.RenderControl.Primes.DrawArc":
                            if(((DrawArc)oLyr.oPrimes[i]).PolyGroup > 0)
                            {
                                oLyr.bSaveAsPoly = true;
                                breakLoop = true;
                            }
                            break;
                    }
                    if(breakLoop)
                        break;
                }
            }
        }

        // check for text primes that need to be added to the glass layers
        foreach(PrimeContainer oPrCon in retPrimes)
        {
            // Text goes only to containers whose first layer is glass. A text whose rectangle
            // center lies within 0.1 of a layer's primes joins that layer. The break allows at
            // most one text per layer, and text that never matches is dropped.
            if(oPrCon.oLayers.Count > 0
                && reG.IsMatch(((LayerContainer)oPrCon.oLayers[0]).sLayerName))
            {
                foreach(LayerContainer layerCon in oPrCon.oLayers)
                {
                    for(int textIndex = 0; textIndex < oTextPrimes.Count; textIndex++)
                    {
                        DrawText oText = (DrawText)oTextPrimes[textIndex];
                        // if this text is on this layer add it!
                        if(PrimeHelper.IsPointOnPrimes(new PointF(oText.X1 + (oText.GetThisPrimeRect().Width/2),
                                                                oText.Y1 + (oText.GetThisPrimeRect().Height/2)),
                                                    layerCon.oPrimes, null, 0.1f))
                        {
                            layerCon.AddPrime(oText);
                            oTextPrimes.RemoveAt(textIndex);
                            break;
                        }
                    }
                }
            }
        }


        // remove absent layers
        for(int i = 0; i < retPrimes.Count; i++)
        {
            // Layers moved or split above can leave containers empty; these are removed before the
            // final shift.
            PrimeContainer copycon = (PrimeContainer)retPrimes[i];

            if(copycon.oLayers.Count <= 0)
                retPrimes.RemoveAt(i--);
        }

        // after removal of layers move back to zero
        if(AdjustStartPointToZero)
            PrimeHelper.ZeroStartPoint(ref retPrimes);

        return retPrimes;
    }

    protected virtual string DispLine(DrawLine oLine)
    {
        // Debug text for a line's endpoints, formatted in the current culture.
        return "Line: (" + oLine.X1.ToString() + "," + oLine.Y1.ToString() +
                ") to (" + oLine.X2.ToString() + "," + oLine.Y2.ToString() + ")";
    }

    protected virtual string DispArc(DrawArc oArc)
    {
        return "Arc: (" + oArc.X1.ToString() + "," + oArc.Y1.ToString() +
                ") to (" + oArc.X2.ToString() + "," + oArc.Y2.ToString() + ")";
    }



    public virtual ArrayList RenderDXFDrawing(StreamReader reader, DrawingType type)
    {
        ArrayList alPrimes = new ArrayList();
        // Both supported drawing types import the same way. Any other type returns an empty list.
        switch(type)
        {
            case(DrawingType.SpecialUnit):
                alPrimes = RenderDXFDrawing(reader);
                break;
            case(DrawingType.StainedGlass):
                // stained glass, dxf rendering is the same as regular dxf rendering
                alPrimes = RenderDXFDrawing(reader);
                break;
        }

        return alPrimes;
    }

    protected virtual Color ConvertToColor(string colorNumber)
    {
        var retVal = Color.Aqua;

        // Matches the exact string only, so "01" or " 1" fall through to Aqua, as does any number
        // not listed.
        if(colorNumber == 1.ToString())
            retVal = Color.Red;
        else if(colorNumber == 2.ToString())
            retVal = Color.Yellow;
        else if(colorNumber == 3.ToString())
            retVal = Color.Green;
        else if(colorNumber == 8.ToString())
            retVal = Color.Gray;
        else if(colorNumber == 5.ToString())
            retVal = Color.Blue;
        else if(colorNumber == 4.ToString())
            retVal = Color.Cyan;
        else if(colorNumber == 6.ToString())
            retVal = Color.Magenta;
        else if(colorNumber == 7.ToString())
            retVal = Color.White;
        else if(colorNumber == "153")
            retVal = Color.FromArgb(102, 153, 204);
        else if(colorNumber == "122")
            retVal = Color.FromArgb(0, 204, 153);

        return retVal;
    }
}
