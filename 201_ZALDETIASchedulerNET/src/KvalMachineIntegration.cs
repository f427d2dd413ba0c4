/*
 * Builds fixed-column text files for a Kval machine from assembly instructions stored in a
 * scheduler database. CreateOutputFile reads instruction rows for the chosen assemblies through
 * GetData and turns each row into a KvalInstruction whose name gives its line, column and width.
 * It groups the instructions by work order and unit into KvalIntegrationBuilder objects kept in
 * m_oLineItems. Each builder orders its lines by line number, and each line lays its fields over
 * one text row by column. One file per work order and unit is written under OutputFilePath1 and
 * may be copied under OutputFilePath2, so DataAccess and at least one path must be set first.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;
using System.Data;
using System.Data.SqlClient;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// Implementation of ICreateMachineIntegrationFile for Kval
    /// </summary>
    class KvalMachineIntegration : ICreateMachineIntegrationFile, ICreateMachineIntegrationFile2
    {
        /// <summary>
        /// Maps a file key (work order, a dash, unit number) to the builder that collects that
        /// file's instructions. Nothing in this class clears it, so entries stay for the object's
        /// lifetime and each later call writes their files again along with any new ones.
        /// </summary>
        private Dictionary<string, KvalIntegrationBuilder> m_oLineItems = new Dictionary<string, KvalIntegrationBuilder>();

        public KvalMachineIntegration()
        {
            // Only the extension of this name is used: MakeFileName takes it when OutputFilePath1
            // has no extension of its own, so the default gives .txt files.
            DefaultFileName1 = @"Kval.txt";
            // Being empty, this gives no extension to copies placed under an OutputFilePath2 that
            // has none.
            DefaultFileName2 = string.Empty;
            OutputFilePath1 = string.Empty;
            OutputFilePath2 = string.Empty;
        }

        #region ICreateMachineIntegrationFile Implementation
        public System.Xml.XmlNode ConfigXML
        {
            // The setter discards the value, so this integration reads no settings from
            // configuration XML.
            set {  }
        }

        public ZALDETIA.View.ViewTypes CurrentViewType
        {
            get;
            set;
        }

        public BaseDataAccess DataAccess
        {
            get;
            set;
        }

        public string DefaultFileName1
        {
            get;
            set;
        }

        public string DefaultFileName2
        {
            get;
            set;
        }

        public string OutputFilePath1
        {
            get;
            set;
        }

        public string OutputFilePath2
        {
            get;
            set;
        }

        public bool UseView
        {
            get;
            set;
        }

        /// <summary>
        /// This overload and the next two throw for every call; only the overloads that take a
        /// machine ID produce output.
        /// </summary>
        public bool CreateOutputFile(string BatchID)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public bool CreateOutputFile(ZALDETIA.View.IView oView)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public bool CreateOutputFile(string LineItemID, string OutputFilePath)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public bool CreateOutputFile(string BatchID, string MachineID, ArrayList oViewData)
        {
            // When a view is in use but supplied no rows there is nothing to export, and the
            // method reports success without touching the database or any file.
            if (oViewData.Count > 0 || !this.UseView) 
            {
                // Resolves which assemblies of the batch belong to this machine, filtered by the
                // view rows and view type, then hands them to the overload below.
                ArrayList assemblyIDs = this.DataAccess.GetAssemblyIDsForMachineAndBatch(BatchID, MachineID, oViewData, this.CurrentViewType);
                
                return CreateOutputFile(BatchID, MachineID, assemblyIDs, oViewData);
            }
            return true;
        }

        /// <summary>
        /// Creates Kval integration files for the specified batch orders and puts them in the output folders.
        /// </summary>
        /// <param name="BatchOrders">Assembly batches to use</param>
        public bool CreateOutputFile(string BatchID, string MachineID, ArrayList BatchOrders, ArrayList oViewData)
        {
            // Any exception from the array cast, the query or the file I/O is caught below and
            // becomes a false result, so callers see failure only as a false return.
            try
            {
                // With neither output path configured there is nowhere to write, so it stops
                // before querying.
                if (this.OutputFilePath1.Length == 0 && this.OutputFilePath2.Length == 0)
                {
                    return false;
                }

                // ToArray(typeof(AssemblyBatch)) needs every element of BatchOrders to be an
                // AssemblyBatch; any other element throws, and the catch turns that into false.
                DataTable oDataTable = GetData(new List<AssemblyBatch>((AssemblyBatch[])BatchOrders.ToArray(typeof(AssemblyBatch))));

                if (oDataTable.Rows.Count > 0)
                {
                    // Add the integration to our collection
                    string sWorkOrder;
                    string sUnit;
                    string sFile;
                    foreach (System.Data.DataRow oRow in oDataTable.Rows)
                    {
                        KvalInstruction oI = new KvalInstruction();

                        int i32Qty;
                        // The query always returns 1 for WOCount, so Quantity is 1 in practice; a
                        // value that fails to parse or is negative leaves Quantity null.
                        if (int.TryParse(oRow["WOCount"].ToString(), out i32Qty)
                         && i32Qty >= 0)
                        {
                            oI.Quantity = (uint)i32Qty;
                        }

                        oI.WorkOrderNumber = oRow["LIWorkOrderNumber"].ToString();
                        // Batches are left-joined, so BatchNumber can be DBNull, whose ToString
                        // gives an empty string.
                        oI.BatchNumber = oRow["BatchNumber"].ToString();
                        // Fills Line, Position and Length from a name such as KVAL.3.10.5; names
                        // without that shape leave them null, and the instruction is later dropped
                        // or skipped.
                        oI.ParseLocation(oRow["Instruction"].ToString());
                        oI.Value = oRow["Value"].ToString();

                        sWorkOrder = "";
                        if (oRow["WorkOrderNumber"] != System.DBNull.Value)
                        {
                            sWorkOrder = oRow["WorkOrderNumber"].ToString();
                        }

                        sUnit = "";
                        if (oRow["UnitNumber"] != System.DBNull.Value)
                        {
                            sUnit = oRow["UnitNumber"].ToString();
                        }

                        // Groups rows into one file per work order and unit: work order WO123 with
                        // unit 7 gives key WO123-7, and a null work order leaves that side empty,
                        // as in -7.
                        sFile = sWorkOrder + "-" + sUnit;

                        // Rows with the same key share one builder, so their instructions end up
                        // in the same file.
                        if (!m_oLineItems.ContainsKey(sFile))
                        {
                            m_oLineItems.Add(sFile, new KvalIntegrationBuilder());
                        }

                        m_oLineItems[sFile].AddInstruction(oI);
                    }

                    foreach (KeyValuePair<string, KvalIntegrationBuilder> oKVP in m_oLineItems)
                    {
                        // GetIntegration ends every row with a newline; trimming removes the
                        // trailing CR and LF characters so the file does not end with an empty
                        // line. A builder whose instructions all lacked a line number yields an
                        // empty string and no file.
                        string sOutput = oKVP.Value.GetIntegration().TrimEnd(Environment.NewLine.ToCharArray());

                        if (sOutput.Length > 0)
                        {
                            String sFile1 = MakeFileName(OutputFilePath1, DefaultFileName1, oKVP.Key);

                            // Write the integration to the file
                            FileInfo oFile = new FileInfo(sFile1);
                            // CreateText creates or overwrites the file, so a rerun for the same
                            // key replaces its earlier contents.
                            using (TextWriter oTW = oFile.CreateText())
                            {
                                oTW.Write(sOutput);
                                oTW.Close();
                            }

                            // The copy is made only when the first write produced a file and the
                            // second path is not blank and differs textually from the first;
                            // passing true to Copy replaces any older copy.
                            if (File.Exists(sFile1) && OutputFilePath1 != OutputFilePath2 && OutputFilePath2.Trim().Length > 0)
                            {
                                File.Copy(sFile1, MakeFileName(OutputFilePath2, DefaultFileName2, oKVP.Key), true);
                            }
                        }
                    }

                    // Return true to indicate that this created an output file successfully
                    return true;
                }

                // Return false to indicate that no output file was created
                return false;
            }
            catch (System.Exception)
            {
                // Return false to indicate that no output file was created
                return false;
            }
        }

        /// <summary>
        /// Builds one SELECT for the configured schema that returns a row per non-empty KVAL
        /// instruction of each requested assembly, with its work order, line item field, batch name
        /// and the assembly's Unit Number value. The IDs are passed as SQL parameters created by
        /// MakeCommaDelimitedList.
        /// </summary>
        private DataTable GetData(List<AssemblyBatch> BatchOrders)
        {
            string oConnectionString = string.Empty;
            StringBuilder oQuery = new StringBuilder();
            List<SqlParameter> oParameters = new List<SqlParameter>();
            // Both branches return the same column names from different table layouts, so the row
            // handling in CreateOutputFile works for either schema.
            if (this.DataAccess.SchedulerConfiguration.UseFENMEROSchema)
            {
                oConnectionString = this.DataAccess.SchedulerConfiguration.FENMEROConnectionString;
                oQuery.AppendLine("SELECT   1 AS WOCount ");
                oQuery.AppendLine("       , LineItems.Field2 AS LIWorkOrderNumber ");
                oQuery.AppendLine("       , Batches.Name AS BatchNumber ");
                oQuery.AppendLine("       , AssemblyInstructions.Name AS Instruction ");
                oQuery.AppendLine("       , AssemblyInstructions.InstructionValue AS Value ");
                oQuery.AppendLine("       , UN.InstructionValue AS UnitNumber ");
                oQuery.AppendLine("       , WorkOrders.WorkOrderNumber ");
                oQuery.AppendLine("FROM     WorkOrders WITH(NOLOCK) ");
                oQuery.AppendLine("         INNER JOIN AssemblyInstances WITH(NOLOCK) ");
                oQuery.AppendLine("         ON       WorkOrders.WorkOrderID = AssemblyInstances.WorkOrderID ");
                oQuery.AppendLine("         INNER JOIN AssemblyInstructions WITH(NOLOCK) ");
                oQuery.AppendLine("         ON       AssemblyInstructions.AssemblyID = AssemblyInstances.AssemblyID ");
                oQuery.AppendLine("         INNER JOIN AssembliesToMasterSchedules WITH(NOLOCK) ");
                oQuery.AppendLine("         ON       AssemblyInstances.AssemblyInstanceID = AssembliesToMasterSchedules.AssemblyInstanceID ");
                oQuery.AppendLine("         INNER JOIN LineItems ");
                oQuery.AppendLine("         ON       WorkOrders.LineItemID = LineItems.LineItemID ");
                oQuery.AppendLine("         LEFT OUTER JOIN Batches WITH(NOLOCK) ");
                oQuery.AppendLine("         ON       AssembliesToMasterSchedules.BatchID = Batches.BatchID ");
                // Inner join on the assembly's Unit Number instruction: an assembly without one
                // yields no rows at all, so none of its KVAL instructions are exported.
                oQuery.AppendLine("         INNER JOIN AssemblyInstructions UN WITH (NOLOCK) ON UN.Name = 'Unit Number' ");
                oQuery.AppendLine("                  AND UN.AssemblyID = AssemblyInstances.AssemblyID ");
                // Here names starting with KVAL match even without the dot; ParseLocation still
                // sets a location only when the first dot-separated part equals KVAL.
                oQuery.AppendLine("WHERE    AssemblyInstructions.Name LIKE 'KVAL%' ");
                oQuery.AppendLine("     AND AssemblyInstructions.InstructionValue <> '' ");
                oQuery.AppendLine("     AND AssemblyInstances.AssemblyInstanceID IN("
                                + MakeCommaDelimitedList(BatchOrders, oParameters) + ")");
            }
            else
            {
                oConnectionString = this.DataAccess.SchedulerConfiguration.SchedulerConnectionString;
                string oCenterPoint_Database = this.DataAccess.SchedulerConfiguration.CenterPointDatabase;

                oQuery.AppendLine("SELECT   1 AS WOCount ");
                oQuery.AppendLine("       , LineItems.Field2 AS LIWorkOrderNumber ");
                oQuery.AppendLine("       , Batch.Name AS BatchNumber ");
                oQuery.AppendLine("       , AssemblyInstruction.Name AS Instruction ");
                oQuery.AppendLine("       , AssemblyInstruction.InstructionValue AS Value ");
                oQuery.AppendLine("       , UN.InstructionValue AS UnitNumber ");
                oQuery.AppendLine("       , WorkOrders.WorkOrderNumber ");
                oQuery.AppendLine("FROM     WorkOrders WITH(NOLOCK) ");
                oQuery.AppendLine("         INNER JOIN AssemblySequence WITH(NOLOCK) ");
                oQuery.AppendLine("         ON       WorkOrders.WorkOrderID = AssemblySequence.WorkOrderID ");
                oQuery.AppendLine("         INNER JOIN AssemblyToMasterSchedule WITH(NOLOCK) ");
                oQuery.AppendLine("         ON       AssemblySequence.AssemblySequenceID = AssemblyToMasterSchedule.AssemblySequenceID ");
                oQuery.AppendLine("         INNER JOIN AssemblyInstruction WITH(NOLOCK) ");
                oQuery.AppendLine("         ON       AssemblySequence.AssemblyID = AssemblyInstruction.AssemblyID ");
                // The line item table lives in another database whose name comes from
                // configuration and is placed directly into the query text.
                oQuery.AppendLine("         INNER JOIN " + oCenterPoint_Database + ".dbo.LineItems WITH(NOLOCK) ");
                oQuery.AppendLine("         ON       WorkOrders.LineItemID = LineItems.LineItemID ");
                oQuery.AppendLine("         LEFT JOIN Batch WITH(NOLOCK) ");
                oQuery.AppendLine("         ON       AssemblyToMasterSchedule.BatchID = Batch.BID ");
                oQuery.AppendLine("         INNER JOIN AssemblyInstruction UN WITH (NOLOCK) ON UN.Name = 'Unit Number' ");
                oQuery.AppendLine("                  AND UN.AssemblyID = AssemblySequence.AssemblyID ");
                // This schema requires the KVAL. prefix with its dot.
                oQuery.AppendLine("WHERE    AssemblyInstruction.Name LIKE 'KVAL.%' ");
                oQuery.AppendLine("     AND AssemblyInstruction.InstructionValue <> '' ");
                oQuery.AppendLine("     AND AssemblySequence.AssemblySequenceID IN("
                                + MakeCommaDelimitedList(BatchOrders, oParameters) + ")");
            }

            DataTable Results = new DataTable();
            // Each call opens its own connection; Fill opens and closes it around the query.
            using (SqlConnection oConn = new SqlConnection(oConnectionString))
            using (SqlCommand oCmd = new SqlCommand(oQuery.ToString(), oConn))
            using (SqlDataAdapter oDA = new SqlDataAdapter(oCmd))
            {
                // The parameter list was filled while the IN clause was built, so its names match
                // the placeholders in the query text.
                oCmd.Parameters.AddRange(oParameters.ToArray());
                oDA.SelectCommand.CommandTimeout = this.DataAccess.SchedulerConfiguration.CommandTimeOut;
                oDA.Fill(Results);
            }

            return Results;
        }

        private static string MakeCommaDelimitedList(List<AssemblyBatch> batchOrders, List<SqlParameter> parameters)
        {
            StringBuilder oResult = new StringBuilder();

            string sData;
            foreach (var oAssembly in batchOrders)
            {
                sData = "@ID" + parameters.Count.ToString();
                // If the boxed ID is null, DBNull.Value is sent instead.
                parameters.Add(new SqlParameter(sData, (object)oAssembly.AssemblySequenceID ?? DBNull.Value));

                if (oResult.Length == 0)
                {
                    oResult.Append(sData);
                }
                else
                {
                    oResult.Append("," + sData);
                }
            }

            return oResult.ToString();
        }

        /// <summary>
        /// Joins the directory of Path, the cleaned sFile as the name, and an extension taken from
        /// Path when it has one, otherwise from FileName. Path C:\Out\kval.dat with key WO1-7 gives
        /// C:\Out\WO1-7.dat, and Path C:\Out\ with FileName Kval.txt gives C:\Out\WO1-7.txt.
        /// </summary>
        private string MakeFileName(string Path, string FileName, string sFile)
        {
            string sOut;
            string sExt;

            if (System.IO.Path.HasExtension(Path))
            {
                sOut = System.IO.Path.GetDirectoryName(Path);
                sExt = System.IO.Path.GetExtension(Path);
            }
            else
            {
                // GetDirectoryName drops the last segment, so an extensionless path must end in a
                // separator to name the folder itself; C:\Out\Kval without one resolves to C:\Out.
                sOut = System.IO.Path.GetDirectoryName(Path);
                sExt = System.IO.Path.GetExtension(FileName);
            }

            // Collapses runs of dots, repeating until no double dot remains, so A...B becomes A.B.
            while (sFile.Contains(".."))
            {
                sFile = sFile.Replace("..", ".");
            }

            // Removes characters not allowed in file names, such as a slash in a work order
            // number, so the key stays a single file name.
            foreach (char c in System.IO.Path.GetInvalidFileNameChars())
            {
                sFile = sFile.Replace(c.ToString(), string.Empty);
            }

            return System.IO.Path.Combine(sOut, sFile + sExt);
        }


        #endregion

        /// <summary>
        /// One KVAL field from a query row: its line, its 1-based column, its width and the text to
        /// print there.
        /// </summary>
        private class KvalInstruction
        {
            public KvalInstruction()
            {
                BatchNumber = string.Empty;
                WorkOrderNumber = string.Empty;
                Value = string.Empty;
                Line = null;
                Position = null;
                Length = null;
                Quantity = null;
            }

            public string BatchNumber { get; set; }

            public uint? Length { get; set; }

            public uint? Line { get; set; }

            public uint? Position { get; set; }

            public uint? Quantity { get; set; }

            public string Value { get; set; }

            public string WorkOrderNumber { get; set; }

            public void ParseLocation(string instruction)
            {
                if (instruction.Contains("."))
                {
                    string[] oSplit = instruction.Split(new Char[]{'.'});

                    if (oSplit.Length > 0 && oSplit[0].Equals("KVAL", StringComparison.OrdinalIgnoreCase))
                    {
                        if (oSplit.Length > 1)
                        {
                            uint iResult;
                            if (uint.TryParse(oSplit[1], out iResult))
                            {
                                Line = iResult;
                            }
                            else
                            {
                                Line = null;
                            }
                        }

                        if (oSplit.Length > 2)
                        {
                            uint iResult;
                            if (uint.TryParse(oSplit[2], out iResult))
                            {
                                Position = iResult;
                            }
                            else
                            {
                                Position = null;
                            }
                        }

                        if (oSplit.Length > 3)
                        {
                            uint iResult;
                            if (uint.TryParse(oSplit[3], out iResult))
                            {
                                Length = iResult;
                            }
                            else
                            {
                                Line = null;
                            }
                        }
                    }
                }
            }

            /// <summary>
            /// Returns the field text padded with spaces or cut to exactly Length characters: AB
            /// with Length 5 gives "AB   ", and ABCDEFG with Length 4 gives ABCD. The values [Batch
            /// Number], [LIWorkOrderNumber] and [Quantity], trimmed and in any case, are replaced
            /// by the row's data. Length.Value is read even when the location is incomplete, so
            /// Length must be set; KvalIntegrationLine calls this only for fields with Position and
            /// Length.
            /// </summary>
            public override string ToString()
            {
                string result = string.Empty;

                if (Line != null && Position != null && Length != null && Value != null)
                {

                    result = Value;
                    if (Value.Trim().Equals("[Batch Number]", StringComparison.OrdinalIgnoreCase))
                    {
                        if (BatchNumber != null)
                        {
                            result = BatchNumber;
                        }
                    }
                    else if (Value.Trim().Equals("[LIWorkOrderNumber]", StringComparison.OrdinalIgnoreCase))
                    {
                        if (WorkOrderNumber != null)
                        {
                            result = WorkOrderNumber;
                        }
                    }
                    else if (Value.Trim().Equals("[Quantity]", StringComparison.OrdinalIgnoreCase))
                    {
                        // A null Quantity keeps the placeholder text itself as the output.
                        if (Quantity != null)
                        {
                            result = Quantity.ToString();
                        }
                    }
                }

                return result.PadRight((int)Length.Value, ' ').Substring(0, (int)Length.Value);
            }
        }

        /// <summary>
        /// Collects the instructions for one output file and renders them as rows; the SortedList
        /// keeps lines in ascending KVAL line number whatever order the rows arrive in.
        /// </summary>
        private class KvalIntegrationBuilder
        {
            private SortedList<uint, KvalIntegrationLine> m_oInstructions = new SortedList<uint, KvalIntegrationLine>();

            public void AddInstruction(KvalInstruction instruction)
            {
                // An instruction without a line number is dropped here without notice.
                if (instruction.Line != null)
                {
                    if (!m_oInstructions.ContainsKey(instruction.Line.Value))
                    {
                        m_oInstructions.Add(instruction.Line.Value, new KvalIntegrationLine(instruction.Line.Value));
                    }

                    m_oInstructions[instruction.Line.Value].AddInstruction(instruction);
                }
            }

            public string GetIntegration()
            {
                StringBuilder sb = new StringBuilder();
                int iLine = 0;
                foreach (KvalIntegrationLine oL in m_oInstructions.Values) 
                {
                    if (iLine > 0)
                    {
                        // Output a line number line
                        sb.AppendLine(oL.ToString(true, iLine));
                    }
                    sb.AppendLine(oL.ToString(false, iLine));
                    iLine++;
                }
                return sb.ToString();
            }

            /// <summary>
            /// Holds the instructions that share one KVAL line number and lays them out as a single
            /// row.
            /// </summary>
            private class KvalIntegrationLine
            {
                private uint m_iLineNumber;
                private List<KvalInstruction> m_oInstructions = new List<KvalInstruction>();

                public KvalIntegrationLine(uint lineNumber)
                {
                    m_iLineNumber = lineNumber;
                }

                public uint LineNumber
                {
                    get { return m_iLineNumber; }
                }

                public void AddInstruction(KvalInstruction instruction)
                {
                    // Rejects instructions for another line; the builder only passes matching
                    // ones.
                    if (instruction.Line != null && instruction.Line == this.LineNumber)
                    {
                        m_oInstructions.Add(instruction);
                    }
                }

                public override string ToString()
                {
                    return ToString(false, 0);
                }

                /// <summary>
                /// Places each field that has a Position and Length onto an initially empty string
                /// in ascending Position order, so later fields overwrite earlier ones where they
                /// overlap. List.Sort is not stable, so fields with the same Position may be placed
                /// in either order.
                /// </summary>
                public string ToString(bool bLineNumLine, int iLineNumber)
                {
                    string sOut = string.Empty;

                    List<KvalInstruction> Inst = m_oInstructions.FindAll(m => m.Position != null && m.Length != null);

                    Inst.Sort(delegate(KvalInstruction x, KvalInstruction y)
                    {
                        return x.Position.Value.CompareTo(y.Position.Value);
                    });

                    foreach (KvalInstruction oI in Inst)
                    {
                        sOut = InsertAndOverwrite(sOut, oI.ToString(), oI.Position.Value, bLineNumLine, iLineNumber);
                    }

                    return sOut;
                }

                /// <summary>
                /// Writes replacement into source at 1-based column start and keeps any text after
                /// the replaced span. Source ABCDEFGHIJ with xy at column 4 gives ABCxyFGHIJ, and
                /// source AB with xy at column 6 gives "AB   xy", the gap filled with spaces.
                /// </summary>
                private string InsertAndOverwrite(string source, string replacement, uint start, bool bLineNumLine, int iLineNumber)
                {
                    start --;
                    // On a marker row the field starting in the first column becomes LK (n) padded
                    // to that field's width, so width 10 and n 2 give "LK (2)    "; PadRight never
                    // shortens, so a narrower field grows to fit the marker.
                    if (bLineNumLine && start == 0) { int lenRep = replacement.Length; replacement = "LK (" + iLineNumber.ToString() + ")"; replacement = replacement.PadRight(lenRep); }
                    uint end = start + (uint)(replacement.Length);

                    // Pads or cuts the text built so far to the start column. When the line is
                    // still empty, it is filled with spaces up to the start column.
                    string pre = this.MakeField(start, ' ', source);
                    string post = string.Empty;
                    if (source.Length > end)
                    {
                        // The length works out to source.Length minus end, because pre is exactly
                        // start characters long, so post is everything in source after the
                        // overwritten span.
                        post = source.Substring((int)end, source.Length - pre.Length - replacement.Length);
                    }

                    return pre + replacement + post;

                }

                /// <summary>
                /// Returns input padded with pad or cut to exactly length characters; an empty
                /// input gives length pad characters.
                /// </summary>
                private string MakeField(uint length, char pad, string input)
                {
                    if (input.Length == 0)
                    {
                        return new string(pad, (int)length);
                    }
                    else
                    {
                        return input.PadRight((int)length, pad).Substring(0, (int)length);
                    }
                }
            }
        }
    
    }
}
