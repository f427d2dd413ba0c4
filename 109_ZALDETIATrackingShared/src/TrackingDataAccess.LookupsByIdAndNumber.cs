/*
 * Loads tracking records from SQL Server by ID or number: assemblies, sales orders, reason codes,
 * line items, work orders and assembly sequences. It also renders stored drawings for line items
 * and work orders into base64 PNG strings. Most lookups lock this instance, open a connection from
 * GetFENMEROConn, run a stored procedure with one parameter, fill an object from the first row
 * through a Fill helper, and close reader and connection in finally. Drawing columns are tried in
 * a fixed priority order, and the chosen bytes go through Zip.UnZipDataByte into a stream, which
 * becomes primes drawn on a bitmap of m_iResolutionWidth by m_iResolutionHeight. Errors are shown
 * through ErrorHandler and not rethrown, so callers get an empty or partly filled object, or null
 * for reason codes and assembly sequences; GetSalesOrderErrorMessage is the one lookup that lets
 * exceptions reach the caller.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;

using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Drawing.Imaging;
using System.Drawing;
using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using System.Reflection;

namespace ZALDETIA.TrackingShared
{
    public partial class TrackingDataAccess
    {
        /// <summary>
        /// Returns each distinct assembly that has at least one non-rejected instance on the given
        /// work order, sorted by assembly name. The query aliases Name as AssmName because
        /// FillAssembly looks for that column. If the work order has no such instances the list is
        /// empty. On an error the dialog is shown and the rows read before the failure are returned
        /// unsorted, since the sort runs only after the reader finishes.
        /// </summary>
        public List<Assembly> GetNonRejectedAssembliesForWorkOrder(int workOrderID)
        {
            List<Assembly> assemblyList = new List<ZALDETIA.TrackingShared.Assembly>();
            try
            {
                // DISTINCT collapses the many instances of one assembly into a single row, and
                // Reject = 0 drops rejected instances, so an assembly whose instances are all
                // rejected does not appear at all.
                string sqlStatement = @"
                    SELECT DISTINCT A.AssemblyID, A.Name AS AssmName, A.Description
                    FROM dbo.Assemblies A
                    INNER JOIN dbo.AssemblyInstances AI ON AI.AssemblyID = A.AssemblyID 
                    WHERE AI.WorkOrderID = @WorkOrderID
                        AND AI.Reject = 0";

                // ExecuteReader is called without an Open, so GetFENMEROConn must hand back an
                // open connection. The using blocks dispose reader, command and connection in
                // reverse order even when a read throws, and that happens before the catch below
                // runs.
                using (SqlConnection conn = GetFENMEROConn())
                {
                    using (SqlCommand cmd = new SqlCommand(sqlStatement, conn))
                    {
                        cmd.CommandTimeout = m_iCommandTimeout;
                        // AddWithValue infers the parameter type from the C# int, so @WorkOrderID
                        // is sent as an Int parameter.
                        cmd.Parameters.AddWithValue("@WorkOrderID", workOrderID);
                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                Assembly assembly = new Assembly();
                                // Each row gets its own Assembly object. This query returns no
                                // ParentAssemblyID column, so FillAssembly leaves that property as
                                // the new Assembly has it.
                                FillAssembly(assembly, reader);
                                assemblyList.Add(assembly);
                            }
                        }
                    }
                }

                // Ordel by Assembly Name
                assemblyList = assemblyList.OrderBy(a => a.AssemblyName).ToList();
            }
            catch (Exception Ex)
            {
                // The exception is handed to ErrorHandler and shown with ShowDialog instead of
                // being rethrown, so the caller cannot tell a failed query from an empty work
                // order.
                ErrorHandler err = new ErrorHandler(Ex);
                err.ShowDialog();
                err.Dispose();
            }

            return assemblyList;
        }

        /// <summary>
        /// Copies the assembly columns present in the current reader row onto oAssembly, and leaves
        /// a property untouched when its column is missing or DBNull. Checking the column list
        /// first lets one filler serve readers of different shapes, such as the assembly query
        /// above and the rows handled by FillAssemblySequence. The list is rebuilt on every call,
        /// so it always matches the result set the reader is on.
        /// </summary>
        private void FillAssembly(Assembly oAssembly, SqlDataReader oReader)
        {
            List<String> columnNames = GetColumnsFromSqlDataReader(oReader);

            if (columnNames.Contains("AssemblyID") && oReader["AssemblyID"] != DBNull.Value)
            {
                oAssembly.AssemblyID = Convert.ToInt32(oReader["AssemblyID"]);
            }
            if (columnNames.Contains("AssmName") && oReader["AssmName"] != DBNull.Value)
            {
                oAssembly.AssemblyName = Convert.ToString(oReader["AssmName"]);
            }
            // When a row carries both AssmName and AssemblyName, this later assignment wins and
            // AssemblyName overwrites the value taken from AssmName.
            if (columnNames.Contains("AssemblyName") && oReader["AssemblyName"] != DBNull.Value)
            {
                oAssembly.AssemblyName = Convert.ToString(oReader["AssemblyName"]);
            }
            if (columnNames.Contains("Description") && oReader["Description"] != DBNull.Value)
            {
                oAssembly.Description = Convert.ToString(oReader["Description"]);
            }
            if (columnNames.Contains("ParentAssemblyID") && oReader["ParentAssemblyID"] != DBNull.Value)
            {
                oAssembly.ParentAssemblyID = Convert.ToInt32(oReader["ParentAssemblyID"]);
            }
        }

        /// <summary>
        /// Looks up the sales order for a quote through the GetSalesOrderIDBased stored procedure
        /// and fills it from the first row only; any further rows are ignored. The SalesOrder is
        /// created before the query, so both no match and an error return an object with default
        /// values rather than null. lock (this) serializes this call with the other locked lookups
        /// on the same instance.
        /// </summary>
        public TrackingShared.SalesOrder GetSalesOrderIDBased(System.Guid QuoteID)
        {
            lock (this)
            {
                SqlConnection oConn = null;
                SqlCommand oCmd = null;
                SqlDataReader oReader = null;
                TrackingShared.SalesOrder oSalesOrder = new TrackingShared.SalesOrder();
                try
                {
                    oConn = this.GetFENMEROConn();
                    oCmd = new SqlCommand("GetSalesOrderIDBased", oConn);
                    // CreateParams gets the command by ref together with the name, explicit
                    // SqlDbType and value. Here the type is stated rather than inferred, unlike
                    // the AddWithValue queries.
                    this.CreateParams(ref oCmd, "@QuoteID", SqlDbType.UniqueIdentifier, QuoteID);
                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                    this.SetCommandTimeOut(ref oCmd);
                    oReader = oCmd.ExecuteReader();
                    this.GetColumnsFromSqlDataReader(oReader);

                    if (oReader.Read())
                    {
                        this.FillSalesOrder(oSalesOrder, oReader);
                    }
                }
                catch (Exception Ex)
                {
                    ErrorHandler err = new ErrorHandler(Ex);
                    err.ShowDialog();
                    err.Dispose();
                }
                finally
                {
                    // Each of reader and connection is checked for null because the exception may
                    // come before either was assigned. The reader is closed before its connection.
                    if (oReader != null)
                    {
                        oReader.Close();
                        oReader.Dispose();
                    }
                    if (oConn != null)
                    {
                        oConn.Close();
                        oConn.Dispose();
                    }
                }
                return oSalesOrder;
            }
        }

        /// <summary>
        /// Returns the ErrorStatusMessage column for one quote. It returns an empty string when no
        /// quote matches, because ExecuteScalar gives null, and also when the column is NULL, which
        /// arrives as DBNull. Unlike the other lookups here it has no try/catch, so connection or
        /// query errors propagate to the caller.
        /// </summary>
        public string GetSalesOrderErrorMessage(System.Guid quoteID)
        {
            string sqlStatement = "SELECT ErrorStatusMessage FROM Quotes WHERE QuoteID = @QuoteID";

            using (SqlConnection conn = GetFENMEROConn())
            {
                using (SqlCommand cmd = new SqlCommand(sqlStatement, conn))
                {
                    cmd.CommandTimeout = m_iCommandTimeout;
                    cmd.Parameters.AddWithValue("@QuoteID", quoteID);

                    object result = cmd.ExecuteScalar();
                    if (result != null && result != DBNull.Value)
                    {
                        return result.ToString();
                    }
                }
            }

            return String.Empty;
        }

        /// <summary>
        /// Reads the reason code attached to a line item through GetReasonCodeForLineItem and
        /// returns null when the procedure yields no row. The loop builds a fresh ReasonCode for
        /// each row and reassigns Code each time, so with several rows the last one is returned.
        /// Every column except ID is guarded against DBNull. A NULL ID makes int.Parse throw on the
        /// empty string DBNull.ToString gives; the catch then shows the error, and Code is returned
        /// as the object created just before, with only defaults.
        /// </summary>
        public ZALDETIA.CommonLibrary.ReasonCode GetLineItemReasonCode(System.Guid LineItemID)
        {
            ZALDETIA.CommonLibrary.ReasonCode Code = null;
            lock (this)
            {
                SqlConnection oConn = null;
                SqlCommand oCmd = null;
                SqlDataReader oReader = null;
                try
                {
                    oConn = this.GetFENMEROConn();
                    oCmd = new SqlCommand("GetReasonCodeForLineItem", oConn);
                    this.CreateParams(ref oCmd, "@LineItemID", SqlDbType.UniqueIdentifier, LineItemID);
                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                    this.SetCommandTimeOut(ref oCmd);
                    oReader = oCmd.ExecuteReader();

                    while (oReader.Read())
                    {
                        Code = new ZALDETIA.CommonLibrary.ReasonCode();
                        Code.ID = int.Parse(oReader["ID"].ToString());
                        if (oReader["Code"] != System.DBNull.Value)
                        {
                            Code.Code = oReader["Code"].ToString();
                        }
                        if (oReader["Description"] != System.DBNull.Value)
                        {
                            Code.Description = oReader["Description"].ToString();
                        }
                        if (oReader["StartDate"] != System.DBNull.Value)
                        {
                            // The dates are formatted to text and parsed back with DateTime.Parse
                            // rather than cast, and DiscountPct below goes the same way through
                            // double.Parse.
                            Code.StartDate = DateTime.Parse(oReader["StartDate"].ToString());
                        }
                        if (oReader["EndDate"] != System.DBNull.Value)
                        {
                            Code.EndDate = DateTime.Parse(oReader["EndDate"].ToString());
                        }
                        if (oReader["AllowOnCreditMemo"] != System.DBNull.Value)
                        {
                            Code.AllowOnCreditMemo = Convert.ToBoolean(oReader["AllowOnCreditMemo"]);
                        }
                        if (oReader["AllowOnReturns"] != System.DBNull.Value)
                        {
                            Code.AllowOnReturns = Convert.ToBoolean(oReader["AllowOnReturns"]);
                        }
                        if (oReader["AllowOnOrderEntry"] != System.DBNull.Value)
                        {
                            Code.AllowOnOrderEntry = Convert.ToBoolean(oReader["AllowOnOrderEntry"]);
                        }
                        if (oReader["AllowOnService"] != System.DBNull.Value)
                        {
                            Code.AllowOnService = Convert.ToBoolean(oReader["AllowOnService"]);
                        }
                        if (oReader["DiscountPct"] != System.DBNull.Value)
                        {
                            Code.DiscountPct = double.Parse(oReader["DiscountPct"].ToString());
                        }
                        if (oReader["DiscountType"] != System.DBNull.Value)
                        {
                            Code.DiscountType = oReader["DiscountType"].ToString();
                        }
                        if (oReader["MfgDateRequired"] != System.DBNull.Value)
                        {
                            Code.MfgDateRequired = Convert.ToBoolean(oReader["MfgDateRequired"]);
                        }
                        if (oReader["ReferenceRequired"] != System.DBNull.Value)
                        {
                            Code.ReferenceRequired = Convert.ToBoolean(oReader["ReferenceRequired"]);
                        }
                        if (oReader["GLCode"] != System.DBNull.Value)
                        {
                            Code.GLCode = oReader["GLCode"].ToString();
                        }
                        if (oReader["CommentRequired"] != System.DBNull.Value)
                        {
                            Code.CommentRequired = Convert.ToBoolean(oReader["CommentRequired"]);
                        }
                        if (oReader["IsActive"] != System.DBNull.Value)
                        {
                            Code.IsActive = Convert.ToBoolean(oReader["IsActive"]);
                        }
                        if (oReader["Deleted"] != System.DBNull.Value)
                        {
                            Code.Deleted = Convert.ToBoolean(oReader["Deleted"]);
                        }
                    }
                }
                catch (Exception Ex)
                {
                    ErrorHandler err = new ErrorHandler(Ex);
                    err.ShowDialog();
                    err.Dispose();
                }
                finally
                {
                    if (oReader != null)
                    {
                        oReader.Close();
                        oReader.Dispose();
                    }
                    if (oConn != null)
                    {
                        oConn.Close();
                        oConn.Dispose();
                    }
                }
            }
            // Returned outside the lock. Null here means no row was read, or the connection or
            // command failed before the first row.
            return Code;
        }

        /// <summary>
        /// Loads one line item by its ID through GetLineItemIDBased and fills it from the first row
        /// with FillLineItem. It then renders two pictures from the same row: the line item master
        /// drawing into LineItemMasterImage and the line item's own drawing into LineItemImage.
        /// With no matching row the new LineItem comes back with default values and no images.
        /// Rendering runs inside the try, so a drawing failure is reported like a query error, and
        /// the object is returned with whatever was set before the failure.
        /// </summary>
        public TrackingShared.LineItem GetLineItemIDBased(Guid LineItemID)
        {
            lock (this)
            {
                SqlConnection oConn = null;
                SqlCommand oCmd = null;
                SqlDataReader oReader = null;
                TrackingShared.LineItem oLineItem = new TrackingShared.LineItem();
                List<string> columnNames = null;

                try
                {
                    oConn = this.GetFENMEROConn();
                    oCmd = new SqlCommand("GetLineItemIDBased", oConn);
                    this.CreateParams(ref oCmd, "@LineItemID", SqlDbType.UniqueIdentifier, LineItemID);
                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                    this.SetCommandTimeOut(ref oCmd);
                    oReader = oCmd.ExecuteReader();
                    // The column list is kept because the line item drawing columns are optional
                    // in this result. The master drawing columns just below are read without this
                    // check and must be present, since the SqlDataReader indexer throws
                    // IndexOutOfRangeException for an unknown column name.
                    columnNames = this.GetColumnsFromSqlDataReader(oReader);

                    if (oReader.Read())
                    {
                        this.FillLineItem(oLineItem, oReader, true);

                        //Get the stocked draw from the line item master
                        if (oReader["LIMUnitDrawingHashes_UnitDrawingComp"] != DBNull.Value)
                        {
                            // The hashed master drawing is preferred. When it is NULL, the plain
                            // LIMUnitDrawingComp value is passed even if it is DBNull too;
                            // GetPrimeStreamForWorkOrder then returns null and the master image
                            // becomes an empty string.
                            oLineItem.LineItemMasterImage =
                                GetImageForLineItemMaster(DBNull.Value, oReader["LIMUnitDrawingHashes_UnitDrawingComp"],
                                m_iResolutionWidth, m_iResolutionHeight);
                        }
                        else
                        {
                            oLineItem.LineItemMasterImage =
                                GetImageForLineItemMaster(DBNull.Value, oReader["LIMUnitDrawingComp"],
                                m_iResolutionWidth, m_iResolutionHeight);
                        }

                        //If the xyzSpecialUnitDrawingComp column exists and
                        //is not DBNull
                        if ((columnNames.Contains("LISpecialUnitDrawingComp")) &&
                            (oReader["LISpecialUnitDrawingComp"] != DBNull.Value))
                        {
                            //Then use it
                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LISpecialUnitDrawingComp"]));

                            // The special drawing wins over the hashed drawing, which wins over
                            // the plain one, and only the first present, non-NULL column is
                            // rendered. If none qualifies, this method does not set LineItemImage.
                            // This path converts with ConvertStreamToXmlPrimes, while the master
                            // image goes through ConvertStreamToPrimes in GetWorkOrderImage.
                            oLineItem.LineItemImage = 
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                        else if ((columnNames.Contains("LIUnitDrawingHashes_UnitDrawingComp")) &&
                            (oReader["LIUnitDrawingHashes_UnitDrawingComp"] != DBNull.Value))
                        {
                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LIUnitDrawingHashes_UnitDrawingComp"]));

                            oLineItem.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                        else if ((columnNames.Contains("LIUnitDrawingComp")) &&
                            (oReader["LIUnitDrawingComp"] != DBNull.Value))
                        {
                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LIUnitDrawingComp"]));

                            oLineItem.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                        
                    }
                }
                catch (Exception Ex)
                {
                    ErrorHandler err = new ErrorHandler(Ex);
                    err.ShowDialog();
                    err.Dispose();
                }
                finally
                {
                    if (oReader != null)
                    {
                        oReader.Close();
                        oReader.Dispose();
                    }
                    if (oConn != null)
                    {
                        oConn.Close();
                        oConn.Dispose();
                    }
                }
                return oLineItem;
            }
        }

        /// <summary>
        /// Turns a prime stream into a base64 PNG. It reads the stream with
        /// PrimeConverter.ConvertStreamToXmlPrimes and renders the resulting containers through
        /// PrimesToBase64 at the requested size. The stream is read here but closed by the caller.
        /// </summary>
        private string Base64PrimeSerializationToImage(Stream oStream, int ResolutionWidth, int ResolutionHeight)
        {
            PrimeConverter oConverter = new PrimeConverter();
            System.Collections.ArrayList oPCS = oConverter.ConvertStreamToXmlPrimes(oStream);

            return PrimesToBase64(oPCS, ResolutionWidth, ResolutionHeight);
        }

        /// <summary>
        /// Renders a list of prime containers onto a new bitmap of ResolutionWidth by
        /// ResolutionHeight with dimensions and text primes hidden, encodes it as PNG and returns
        /// the bytes as base64. Unlike GetWorkOrderImage there is no fallback size. A zero or
        /// negative width or height makes the Bitmap constructor throw ArgumentException, which in
        /// the lookups above lands in their catch.
        /// </summary>
        protected string PrimesToBase64(System.Collections.ArrayList oPCS, int ResolutionWidth, int ResolutionHeight)
        {
            //Render the drawing
            RenderDrawing rd = new RenderDrawing();
            rd.PrimeContainers = oPCS;

            Bitmap bmp = new Bitmap(ResolutionWidth, ResolutionHeight);
            Graphics g = Graphics.FromImage(bmp);

            rd.HideDimensions = true;
            rd.HideTextPrimes = true;
            // DrawOnMe paints through the Graphics taken from bmp, so the bitmap holds the drawing
            // once the call returns, and it must run before the Save below.
            rd.DrawOnMe(g, bmp.Width, bmp.Height, true, true);

            //give me the resolution
            Bitmap bm = bmp;

            //Save into a string for base64
            MemoryStream ms = new MemoryStream();
            bm.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
            // The Graphics and bitmap are disposed only after the PNG has been written to the
            // memory stream, because Save needs the live bitmap.
            g.Dispose();
            bmp.Dispose();

            return System.Convert.ToBase64String(ms.GetBuffer());
        }

        /// <summary>
        /// Renders a line item master drawing as a base64 PNG. UnitDrawing is not used; the
        /// compressed bytes in UnitDrawingComp go to GetWorkOrderImage with no window filter and
        /// PullFrom set to LineItemMaster, which makes every layer visible, with dimensions shown
        /// and text hidden. A DBNull UnitDrawingComp yields an empty string. The method is virtual,
        /// so a derived class can replace this rendering.
        /// </summary>
        public virtual string GetImageForLineItemMaster(object UnitDrawing, object UnitDrawingComp, 
            int ResolutionWidth, int ResolutionHeight)
        {
            return GetWorkOrderImage(UnitDrawingComp, ResolutionWidth, 
                ResolutionHeight, System.Guid.Empty, ViewImagePullFrom.LineItemMaster, false, true);
        }

        /// <summary>
        /// Builds a base64 PNG from compressed prime bytes. GetPrimeStreamForWorkOrder produces the
        /// stream and ConvertStreamToPrimes turns it into prime containers. The layer loop then
        /// decides which layers are visible, and DrawOnMe paints them with WireOnly and
        /// BlackOnWhite on a white background. An empty string comes back when UnitDrawingComp is
        /// DBNull or yields an empty stream. WindowID narrows the work-order layers to the
        /// container whose ID matches, and Guid.Empty means every container.
        /// </summary>
        private string GetWorkOrderImage(object UnitDrawingComp, int Width, int Height, 
                                         Guid WindowID, ViewImagePullFrom PullFrom, 
                                         bool HideDimensions, bool HideText)
        {
            string sImageForBmp = "";
            //Get the prime container stream
            Stream oStream = GetPrimeStreamForWorkOrder(UnitDrawingComp);

            //We might not have any primes
            if ((oStream != null) && (oStream.Length > 0))
            {
                //Create a render drawing to render the image
                RenderDrawing drw = new RenderDrawing();

                //Setup the draw primitives to draw the image
                drw.HideDimensions    = HideDimensions;
                drw.HideTextPrimes    = HideText;
                drw.ShowInvisibleLayers = true;
                drw.WireOnly          = true;
                drw.BlackOnWhite      = true;

                //Put the primes on the render drawing container
                drw.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(oStream);

                //Create a bitmap for painting on
                Image bmp;
                // Both sizes must be non-zero to be used; if either is zero the bitmap falls back
                // to 10 by 10 pixels, so 800 by 0 becomes 10 by 10. Negative values are not caught
                // here and make the Bitmap constructor throw.
                if (Width != 0 && Height != 0)
                {
                    bmp = new Bitmap(Width, Height);
                }
                else
                {
                    bmp = new Bitmap(10, 10);
                }

                //Setup an ArrayList to hold the layer tags
                ArrayList oLayerTags = new ArrayList();

                //Loop through ALL the containers and layers
                //and show only the layers we want shown
                PrimeContainer pc;
                DorroTo.RenderControl.Primes.LayerContainer oLayerCont;
                // Entries are cast without checks, so every container ConvertStreamToPrimes
                // returns must be a PrimeContainer, and every entry in its oLayers must be a
                // LayerContainer.
                for (int containerIndex = 0; containerIndex < drw.PrimeContainers.Count; containerIndex++)
                {
                    //Grab the prime container
                    pc = (PrimeContainer)drw.PrimeContainers[containerIndex];

                    //Loop through the layers now
                    for (int layerIdex = 0; layerIdex < pc.oLayers.Count; layerIdex++)
                    {
                        //Grab the layer container
                        oLayerCont = (DorroTo.RenderControl.Primes.LayerContainer)pc.oLayers[layerIdex];
                        // Traced by PullFrom: WorkOrderOnly shows the layers of every container
                        // when WindowID is empty, or only of the container whose ID equals
                        // WindowID. LineItemMaster fails the first test and shows every layer
                        // through the second, and Both shows every layer through one branch or the
                        // other. Each shown layer is tagged true in oLayerTags, which goes to
                        // DrawOnMe. Any other case, such as a WorkOrderOnly call whose container
                        // ID differs from WindowID, clears that whole container's primes, once for
                        // each of its layers.
                        if (((PullFrom == ViewImagePullFrom.WorkOrderOnly) ||
                             (PullFrom == ViewImagePullFrom.Both)) &&
                             ((WindowID == System.Guid.Empty) || (pc.ID == WindowID)))
                        {
                            //Then unhide the window or work order drawing
                            oLayerCont.Invisible = false;

                            //And add the layer tag to the array
                            oLayerTags.Add(new LayerTag(oLayerCont.sLayerName, true));
                        }
                        else if (((PullFrom == ViewImagePullFrom.LineItemMaster) ||
                                 (PullFrom == ViewImagePullFrom.Both)))
                        {
                            oLayerCont.Invisible = false;

                            //And add the layer tag to the array
                            oLayerTags.Add(new LayerTag(oLayerCont.sLayerName, true));
                        }
                        else
                        {
                            //Hide all the other layers and don't load
                            //the primes in them to cut down on bandwidth
                            //between SQL Server and the Vision Unit. Just
                            //to free up resources
                            pc.ClearPrimes();
                        }
                    }
                }

                //Draw the image on the graphics on the image with the proper properties
                drw.DrawOnMe(System.Drawing.Graphics.FromImage(bmp), bmp.Width, bmp.Height,
                             true, true, System.Drawing.Color.White, oLayerTags);



                //Put the bitmap on the screen
                MemoryStream ms = new MemoryStream();
                // The PNG is encoded into the memory stream and converted to base64 before the
                // bitmap is disposed below.
                bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                sImageForBmp = System.Convert.ToBase64String(ms.GetBuffer());

                if (ms != null)
                {
                    ms.Flush();
                    ms.Close();
                }
                ms = null;

                //Close up the bitmap
                if (bmp != null)
                {
                    bmp.Dispose();
                }
                bmp = null;

                //Close up the render drawing too
                drw = null;
            }

            //Close up the stream
            if (oStream != null)
            {
                // The prime stream is closed on every path, including the empty-stream case that
                // skips rendering.
                oStream.Flush();
                oStream.Close();
            }
            oStream = null;
            return sImageForBmp;
        }

        /// <summary>
        /// Wraps compressed drawing bytes in a readable stream. A DBNull argument returns null; any
        /// other value is cast to byte[], passed through Zip.UnZipDataByte and wrapped in a
        /// MemoryStream that the caller must close, and a value of another type fails the cast with
        /// InvalidCastException. Callers such as GetLineItemIDBased already hold this lock on the
        /// same thread; Monitor locks are re-entrant, so the nesting does not block.
        /// </summary>
        public System.IO.Stream GetPrimeStreamForWorkOrder(object UnitDrawingComp)
        {
            lock (this)
            {
                //Create Objects
                System.IO.Stream Retval = null;

                //Get the prime container stream
                if (UnitDrawingComp != System.DBNull.Value)
                {
                    Retval = new System.IO.MemoryStream
                        (ZALDETIA.CommonLibrary.Zip.UnZipDataByte((byte[])UnitDrawingComp));
                }

                return Retval;
            }
        }

        /// <summary>
        /// Loads a work order by its number through GetWorkOrderNumBased, sent as VarChar without
        /// the wildcard GetLineItemNumBased adds, and fills it from the first row with
        /// FillWorkOrder. It renders the line item drawing into LineItemImage using the same
        /// special, hashed, plain column priority as GetLineItemIDBased. No master image is
        /// produced here. With no row or on error, the new WorkOrder comes back with default
        /// values.
        /// </summary>
        public TrackingShared.WorkOrder GetWorkOrderNumBased(string WorkOrderNumber)
        {
            lock (this)
            {
                SqlConnection oConn = null;
                SqlCommand oCmd = null;
                SqlDataReader oReader = null;
                TrackingShared.WorkOrder oOrder = new TrackingShared.WorkOrder();
                List<string> columnNames = null;

                try
                {
                    oConn = this.GetFENMEROConn();
                    oCmd = new SqlCommand("GetWorkOrderNumBased", oConn);
                    this.CreateParams(ref oCmd, "@WorkOrderNumber", SqlDbType.VarChar, WorkOrderNumber);
                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                    this.SetCommandTimeOut(ref oCmd);
                    oReader = oCmd.ExecuteReader();
                    columnNames = GetColumnsFromSqlDataReader(oReader);

                    if (oReader.Read())
                    {
                        this.FillWorkOrder(oOrder, oReader, true);


                        //If the xyzSpecialUnitDrawingComp column exists and
                        //is not DBNull, then use it
                        if ((columnNames.Contains("LISpecialUnitDrawingComp")) &&
                            (oReader["LISpecialUnitDrawingComp"] != DBNull.Value))
                        {

                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LISpecialUnitDrawingComp"]));

                            oOrder.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                        else if ((columnNames.Contains("LIUnitDrawingHashes_UnitDrawingComp")) &&
                            (oReader["LIUnitDrawingHashes_UnitDrawingComp"] != DBNull.Value))
                        {
                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LIUnitDrawingHashes_UnitDrawingComp"]));

                            oOrder.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                        else if ((columnNames.Contains("LIUnitDrawingComp")) &&
                            (oReader["LIUnitDrawingComp"] != DBNull.Value))
                        {
                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LIUnitDrawingComp"]));

                            oOrder.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                    }
                }
                catch (Exception Ex)
                {
                    ErrorHandler err = new ErrorHandler(Ex);
                    err.ShowDialog();
                    err.Dispose();
                }
                finally
                {
                    if (oReader != null)
                    {
                        oReader.Close();
                        oReader.Dispose();
                    }
                    if (oConn != null)
                    {
                        oConn.Close();
                        oConn.Dispose();
                    }
                }
                return oOrder;
            }
        }

        /// <summary>
        /// Works like GetWorkOrderNumBased but is keyed by the integer WorkOrderID through
        /// GetWorkOrderIDBased. The drawing column priority, rendering and error handling are the
        /// same, so the two stay in step when either changes.
        /// </summary>
        public TrackingShared.WorkOrder GetWorkOrderIDBased(int WorkOrderID)
        {
            lock (this)
            {
                SqlConnection oConn = null;
                SqlCommand oCmd = null;
                SqlDataReader oReader = null;
                TrackingShared.WorkOrder oOrder = new TrackingShared.WorkOrder();
                List<string> columnNames = null;

                try
                {
                    oConn = this.GetFENMEROConn();
                    oCmd = new SqlCommand("GetWorkOrderIDBased", oConn);
                    this.CreateParams(ref oCmd, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                    this.SetCommandTimeOut(ref oCmd);
                    oReader = oCmd.ExecuteReader();
                    columnNames = GetColumnsFromSqlDataReader(oReader);

                    if (oReader.Read())
                    {
                        this.FillWorkOrder(oOrder, oReader, true);

                        //If the xyzSpecialUnitDrawingComp column exists and
                        //is not DBNull, then use it
                        if ((columnNames.Contains("LISpecialUnitDrawingComp")) &&
                            (oReader["LISpecialUnitDrawingComp"] != DBNull.Value))
                        {
                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LISpecialUnitDrawingComp"]));

                            oOrder.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                        else if ((columnNames.Contains("LIUnitDrawingHashes_UnitDrawingComp")) &&
                            (oReader["LIUnitDrawingHashes_UnitDrawingComp"] != DBNull.Value))
                        {
                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LIUnitDrawingHashes_UnitDrawingComp"]));

                            oOrder.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                        else if ((columnNames.Contains("LIUnitDrawingComp")) &&
                            (oReader["LIUnitDrawingComp"] != DBNull.Value))
                        {
                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LIUnitDrawingComp"]));

                            oOrder.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                    }
                }
                catch (Exception Ex)
                {
                    ErrorHandler err = new ErrorHandler(Ex);
                    err.ShowDialog();
                    err.Dispose();
                }
                finally
                {
                    if (oReader != null)
                    {
                        oReader.Close();
                        oReader.Dispose();
                    }
                    if (oConn != null)
                    {
                        oConn.Close();
                        oConn.Dispose();
                    }
                }
                return oOrder;
            }
        }

        /// <summary>
        /// Loads a line item by work order number through GetLineItemNumBased and uses only the
        /// first row returned. It differs from GetLineItemIDBased in two places. The master image
        /// is read only from LIMUnitDrawingComp, with no hashed variant. The line item image checks
        /// the special drawing and then LIUnitDrawingComp, skipping
        /// LIUnitDrawingHashes_UnitDrawingComp.
        /// </summary>
        public TrackingShared.LineItem GetLineItemNumBased(string WorkOrderNumber)
        {
            lock (this)
            {
                SqlConnection oConn = null;
                SqlCommand oCmd = null;
                SqlDataReader oReader = null;
                TrackingShared.LineItem oLineItem = new TrackingShared.LineItem();
                List<string> columnNames = null;

                try
                {
                    oConn = this.GetFENMEROConn();
                    // A '%' is appended before the call, so 1234 is sent as 1234%. If the
                    // procedure compares with LIKE, every number beginning with 1234 matches, and
                    // only the first row read is used.
                    string sWorkOrderNumber = WorkOrderNumber + "%";
                    oCmd = new SqlCommand("GetLineItemNumBased", oConn);
                    this.CreateParams(ref oCmd, "@WorkOrderNumber", SqlDbType.VarChar, sWorkOrderNumber);
                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                    this.SetCommandTimeOut(ref oCmd);
                    oReader = oCmd.ExecuteReader();
                    columnNames = GetColumnsFromSqlDataReader(oReader);

                    if (oReader.Read())
                    {
                        this.FillLineItem(oLineItem, oReader, true);

                        // LIMUnitDrawingComp is read without a column check, so the procedure must
                        // return it, and a NULL value gives an empty-string master image.
                        oLineItem.LineItemMasterImage =
                            GetImageForLineItemMaster(DBNull.Value, oReader["LIMUnitDrawingComp"],
                            m_iResolutionWidth, m_iResolutionHeight);

                        //If the xyzSpecialUnitDrawingComp column exists and
                        //is not DBNull, then use it
                        if ((columnNames.Contains("LISpecialUnitDrawingComp")) &&
                            (oReader["LISpecialUnitDrawingComp"] != DBNull.Value))
                        {

                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LISpecialUnitDrawingComp"]));

                            oLineItem.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                        else if ((columnNames.Contains("LIUnitDrawingComp")) &&
                            (oReader["LIUnitDrawingComp"] != DBNull.Value))
                        {
                            Stream oStream = new MemoryStream(Zip.UnZipDataByte((byte[])oReader["LIUnitDrawingComp"]));

                            oLineItem.LineItemImage =
                                Base64PrimeSerializationToImage(oStream, m_iResolutionWidth, m_iResolutionHeight);

                            if (oStream != null)
                            {
                                oStream.Close();
                                oStream = null;
                            }
                        }
                    }
                }
                catch (Exception Ex)
                {
                    ErrorHandler err = new ErrorHandler(Ex);
                    err.ShowDialog();
                    err.Dispose();
                }

                finally
                {
                    if (oReader != null)
                    {
                        oReader.Close();
                        oReader.Dispose();
                    }
                    if (oConn != null)
                    {
                        oConn.Close();
                        oConn.Dispose();
                    }
                }
                return oLineItem;
            }
        }

        
        /// <summary>
        /// Resolves a part sequence number to its assembly instance by running
        /// GetAssemblyInstanceFromPartSequenceNumber through the shared GetAssemblySequence helper.
        /// </summary>
        public AssemblySequence GetAssemblyInstanceFromPartSequenceNumber(int SequenceNumber)
        {
            return GetAssemblySequence(SequenceNumber, "GetAssemblyInstanceFromPartSequenceNumber", "@PartSequenceNumber");
        }

        /// <summary>
        /// Looks up an assembly sequence by instance number; only the procedure and parameter names
        /// differ from the part-sequence lookup above.
        /// </summary>
        public AssemblySequence GetAssemblySequenceNumBased(int SequenceNumber)
        {
            return GetAssemblySequence(SequenceNumber, "GetAssemblySequenceNumBased", "@InstanceNumber");
        }

        /// <summary>
        /// Runs the named stored procedure with one Int parameter, builds an AssemblySequence from
        /// the first row with FillAssemblySequence, and returns it. Unlike the work order and line
        /// item lookups, the result is null when no row comes back or an error occurs before the
        /// first row is read, so callers must check for null. An error during filling returns the
        /// object already created for that row, filled up to the failing column.
        /// </summary>
        private AssemblySequence GetAssemblySequence(int SequenceNumber, string storeProcedureName, string parameterName)
        {
            lock (this)
            {
                SqlConnection oConn = null;
                SqlCommand oCmd = null;
                SqlDataReader oReader = null;
                AssemblySequence oAssmSeq = null;

                try
                {
                    oConn = this.GetFENMEROConn();
                    oCmd = new SqlCommand(storeProcedureName, oConn);
                    this.CreateParams(ref oCmd, parameterName, SqlDbType.Int, SequenceNumber);
                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                    this.SetCommandTimeOut(ref oCmd);
                    oReader = oCmd.ExecuteReader();

                    if (oReader.Read())
                    {
                        oAssmSeq = new AssemblySequence();
                        FillAssemblySequence(oAssmSeq, oReader);
                    }
                }
                catch (Exception Ex)
                {
                    ErrorHandler err = new ErrorHandler(Ex);
                    err.ShowDialog();
                    err.Dispose();
                }
                finally
                {
                    if (oReader != null)
                    {
                        oReader.Close();
                        oReader.Dispose();
                    }
                    if (oConn != null)
                    {
                        oConn.Close();
                        oConn.Dispose();
                    }
                }
                return oAssmSeq;
            }
        }

        /// <summary>
        /// Copies the assembly instance columns of the current row onto oAssmSeq, each only when
        /// the column exists and is not DBNull, then fills the nested Assembly from the same row.
        /// LineItemID and QuoteID are cast straight to Guid, so those columns must be
        /// uniqueidentifier; any other type throws InvalidCastException and the caller's catch
        /// takes over.
        /// </summary>
        private void FillAssemblySequence(AssemblySequence oAssmSeq, SqlDataReader oReader)
        {
            List<string> columnNames = GetColumnsFromSqlDataReader(oReader); 

            if(columnNames.Contains("AssemblyInstanceLocation") && oReader["AssemblyInstanceLocation"] != DBNull.Value)
            {
                oAssmSeq.Location = Convert.ToString(oReader["AssemblyInstanceLocation"]);
            }

            if(columnNames.Contains("AssemblyInstanceSubLocation") && oReader["AssemblyInstanceSubLocation"] != DBNull.Value)
            {
                oAssmSeq.SubLocation = Convert.ToString(oReader["AssemblyInstanceSubLocation"]);
            }

            if(columnNames.Contains("AssemblyInstanceID")&& oReader["AssemblyInstanceID"] != DBNull.Value)
            {
                oAssmSeq.AssemblySequenceID = Convert.ToInt32(oReader["AssemblyInstanceID"]);
            }

            if(columnNames.Contains("InstanceNumber")&& oReader["InstanceNumber"] != DBNull.Value)
            {
                oAssmSeq.SequenceNumber = Convert.ToInt32(oReader["InstanceNumber"]);
            }

            if(columnNames.Contains("WorkOrderID")&& oReader["WorkOrderID"] != DBNull.Value)
            {
                oAssmSeq.WorkOrderID = Convert.ToInt32(oReader["WorkOrderID"]);
            }

            if(columnNames.Contains("WorkOrderNumber")&& oReader["WorkOrderNumber"] != DBNull.Value)
            {
                oAssmSeq.WorkOrderNumber = Convert.ToString(oReader["WorkOrderNumber"]);
            }

            if(columnNames.Contains("LineItemID")&& oReader["LineItemID"] != DBNull.Value)
            {
                oAssmSeq.LineItemID = (Guid)oReader["LineItemID"];
            }

            // LineItemNumber is set only when both parts are present and is built as
            // LIMNumber-LINumber, so LIMNumber 12 and LINumber 3 give 12-3. If either column is
            // missing or NULL the property is left unchanged.
            if(columnNames.Contains("LIMNumber")&& oReader["LIMNumber"] != DBNull.Value &&
                columnNames.Contains("LINumber")&& oReader["LINumber"] != DBNull.Value)
            {
                int LIMNumber = Convert.ToInt32(oReader["LIMNumber"]); 
                int LINumber = Convert.ToInt32(oReader["LINumber"]); 
                oAssmSeq.LineItemNumber = LIMNumber.ToString() + "-" + LINumber.ToString();
            }

            if(columnNames.Contains("QuoteID")&& oReader["QuoteID"] != DBNull.Value)
            {
                oAssmSeq.QuoteID = (Guid)oReader["QuoteID"];
            }

            if(columnNames.Contains("QuoteNumber")&& oReader["QuoteNumber"] != DBNull.Value)
            {
                // The QuoteNumber column is stored as SalesOrderNumber on the sequence.
                oAssmSeq.SalesOrderNumber = Convert.ToString(oReader["QuoteNumber"]);
            }

            if(columnNames.Contains("StartDate")&& oReader["StartDate"] != DBNull.Value)
            {
                oAssmSeq.StartDate = Convert.ToDateTime(oReader["StartDate"]);
            }

            if(columnNames.Contains("Reject")&& oReader["Reject"] != DBNull.Value)
            {
                oAssmSeq.Reject = Convert.ToBoolean(oReader["Reject"]);
            }

            if(columnNames.Contains("ReworkCause")&& oReader["ReworkCause"] != DBNull.Value)
            {
                oAssmSeq.ReworkCause = Convert.ToString(oReader["ReworkCause"]);
            }

            // An Assembly already attached is reused and overwritten only where the row has
            // assembly columns; a new one is created when none is attached. FillAssembly then
            // reads AssemblyID, the name, Description and ParentAssemblyID from this same row. The
            // procedures must therefore give those columns the names FillAssembly looks for, or
            // they are skipped.
            if(oAssmSeq.Assembly == null)
            {
                oAssmSeq.Assembly = new Assembly();
            }

            FillAssembly(oAssmSeq.Assembly, oReader);
        }       
    }
}
