/*
 * Builds plain-English descriptions for BOM rules and keeps custom functions and lookup tables in
 * the database, running every statement through ExecuteSQLQuery, ExecuteSQLNonQuery or
 * ExecuteSQLScalar on oSettings.ConnectionString. GenerateDescription first describes any anded
 * rules. It then joins a condition phrase, built from Templates display names and the rule's
 * question source, with an action phrase whose {TARGET} placeholder is filled from the rule's
 * targets. The removal methods check for rules that still refer to the item, and if any are found
 * they show the referencing IDs and delete nothing. Lookup rows are held in memory as "||"-joined
 * strings and spread across the Attr1–Attr3 and AttrValue columns. InsertLookUpData and
 * GetLookUpData convert in opposite directions, so a row written by one reads back the same
 * through the other.
 */
using System;
using System.Data;
using System.Collections;
using System.Text;
using System.Windows.Forms;

using WeltaRia;
using WeltaRiaEditor.PKScriptGenerator;
using ZALDETIA.BOMGenerator.Logic.BaseObjects;

namespace ZALDETIA.BOMGenerator.Logic
{
    public partial class AdvancedHelperClass
    {
        /// <summary>
        /// Generates a description for a rule
        /// </summary>
        public void GenerateDescription( WeltaRiaEditor.PKScriptGenerator.BOMRule Rule )
        {
            // desc collects the condition phrase. For an Exit rule with no Source it stays empty,
            // so the Description becomes the action text plus a single space.
            string desc = string.Empty;
            string temp;

            // check to see if any rule is anded onto this one	
            if( ( (SimpleRule)Rule ).AndedRules != null )
            {
                // Each anded rule gets its own Description before this one. Each anded rule's own
                // AndedRules are followed too, so a nested chain is described all the way down.
                foreach( BOMRule RuleAhead in ( (SimpleRule)Rule ).AndedRules )
                    this.GenerateDescription( RuleAhead );
            }

            // Exit rules skip the whole "for ... units" condition. Only the Source clause further
            // down can add text for them.
            if( ( (SimpleRule)Rule ).Action != SRActions.Exit )
            {
                desc = "for";

                if( ( (SimpleRule)Rule ).SeriesID != 0 )
                {
                    // Each Templates lookup reads Rows[0] with no count check, so a series ID with
                    // no matching Templates row of that Type makes this line throw instead of
                    // leaving the name out.
                    temp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT DisplayName FROM Templates WHERE ID = " + ( (SimpleRule)Rule ).SeriesID.ToString() + " AND Type = " + Convert.ToInt32( TemplateTypes.Series ).ToString() ).Tables[0].Rows[0]["DisplayName"].ToString();
                    desc = desc + " " + temp + ", ";
                }

                if( ( (SimpleRule)Rule ).ProductType != ProductTypes.AnyType )
                {
                    temp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32( ( (SimpleRule)Rule ).ProductType ).ToString() + " AND Type = " + Convert.ToInt32( TemplateTypes.ProductType ).ToString() ).Tables[0].Rows[0]["DisplayName"].ToString();

                    // Product type, shape and the later names are lowercased, but the series
                    // display name above keeps its case.
                    desc = desc + " " + temp.ToLower() + ", ";
                }

                if( ( (SimpleRule)Rule ).Shape != WindowTypes.NotSet )
                {
                    temp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32( ( (SimpleRule)Rule ).Shape ).ToString() + " AND Type = " + Convert.ToInt32( TemplateTypes.WindowType ).ToString() ).Tables[0].Rows[0]["DisplayName"].ToString();

                    desc = desc + " " + temp.ToLower() + ", ";
                }

                // "for" is three characters, so a length over 4 means at least one name was added
                // with a trailing ", ". Cutting at the last comma removes that separator. For
                // example, "for Alpha, casement, " becomes "for Alpha, casement", and then "for
                // Alpha, casement units".
                if( desc.Length > 4 )
                    desc = desc.Substring( 0, desc.LastIndexOf( "," ) );

                // With no series, type or shape, desc is now "for units". The check further down
                // turns that into "for all units".
                desc += " units";

                if( ( (SimpleRule)Rule ).BaseProductType != ProductTypes.AnyType )
                {
                    temp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32( ( (SimpleRule)Rule ).BaseProductType ).ToString() + " AND Type = " + Convert.ToInt32( TemplateTypes.ProductType ).ToString() ).Tables[0].Rows[0]["DisplayName"].ToString();

                    desc = desc + " with base product type of " + temp.ToLower();
                }

                if( ( (SimpleRule)Rule ).ProductConfiguration != ProductConfigurations.NotSpecified )
                {
                    // Standard uses fixed wording with no query. Any other configuration value is
                    // looked up as a Templates ID of the ProductConfiguration type.
                    if( ( (SimpleRule)Rule ).ProductConfiguration == ProductConfigurations.Standard )
                        desc += " in a standard configuration";
                    else
                    {
                        temp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32( ( (SimpleRule)Rule ).ProductConfiguration ).ToString() + " AND Type = " + Convert.ToInt32( TemplateTypes.ProductConfiguration ).ToString() ).Tables[0].Rows[0]["DisplayName"].ToString();

                        desc = desc + " in a " + temp.ToLower() + " configuration";
                    }
                }
                if( ( (SimpleRule)Rule ).SubUnitType != SubUnitTypes.NotSpecified )
                {
                    temp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT DisplayName FROM Templates WHERE ID = " + Convert.ToInt32( ( (SimpleRule)Rule ).SubUnitType ).ToString() + " AND Type = " + Convert.ToInt32( TemplateTypes.SubUnitType ).ToString() ).Tables[0].Rows[0]["DisplayName"].ToString();

                    desc = desc + " where sub unit type is " + temp.ToLower();
                }

                // SubUnitName is added as it is, not lowercased. An empty string passes the null
                // check and adds the clause with no name after it.
                if( ( (SimpleRule)Rule ).SubUnitName != null )
                    desc = desc + " where sub unit name is " + ( (SimpleRule)Rule ).SubUnitName;

                if( ( (SimpleRule)Rule ).CustomConditionFunction != null )
                    desc = desc + " where the custom condition " + ( (SimpleRule)Rule ).CustomConditionFunction.Name + " is met";
            }

            if( ( (SimpleRule)Rule ).Source != null )
            {
                // For Exit rules desc is still empty here, so the text starts " and where ...".
                // After the final join with the empty action text, the Description begins with two
                // spaces.
                if( ( (SimpleRule)Rule ).Action == SRActions.Exit )
                {
                    desc = desc + " and";
                }

                // Only these five question types add text. Any other Source type leaves desc
                // unchanged.
                switch( ( (SimpleRule)Rule ).Source.Type )
                {
                    case SimpleRuleQuestionTypes.window_question:
                        desc = desc + " where the " + ( (SimpleRule)Rule ).Source.QuestionName +
                            " window question in the " + ( (SimpleRule)Rule ).Source.GroupName +
                            " group is set to " + ( (SimpleRule)Rule ).Source.AnswerName;
                        break;

                    case SimpleRuleQuestionTypes.wrap_question:
                        desc = desc + " where the " + ( (SimpleRule)Rule ).Source.QuestionName +
                            " wrapping question in the " + ( (SimpleRule)Rule ).Source.GroupName +
                            " group is set to " + ( (SimpleRule)Rule ).Source.AnswerName;
                        break;

                    case SimpleRuleQuestionTypes.grille_question:
                        desc = desc + " where the " + ( (SimpleRule)Rule ).Source.QuestionName +
                            " grille question is set to " + ( (SimpleRule)Rule ).Source.AnswerName;
                        break;

                    case SimpleRuleQuestionTypes.grille_length:
                        desc = desc + " with " + ( (SimpleRule)Rule ).Source.AnswerName + " grilles";
                        break;

                    case SimpleRuleQuestionTypes.grille_layout:
                        desc = desc + " with a " + ( (SimpleRule)Rule ).Source.AnswerName + " grille pattern";
                        break;
                }
            }

            // Only an exact match is replaced. A rule that adds a Source clause after "for units"
            // keeps the plain "for units" wording.
            if( desc == "for units" )
            {
                desc = "for all units";
            }

            // temp1 holds the action template and value clauses, and temp2 holds the target phrase
            // that replaces {TARGET}.
            string temp1 = string.Empty;
            string temp2 = string.Empty;

            if( ( (SimpleRule)Rule ).Action != SRActions.Exit )
            {
                switch( ( (SimpleRule)Rule ).Action )
                {
                    case SRActions.Remove:
                        temp1 = "Remove the {TARGET} from the BOM";
                        break;

                    case SRActions.RemoveGrilles:
                        temp1 = "Add the {TARGET} back to the BOM";
                        break;

                    case SRActions.Equal:
                        temp1 = "Set the {TARGET} equal to";
                        break;

                    case SRActions.Increase:
                        temp1 = "Increase the {TARGET} by";
                        break;

                    case SRActions.Multiply:
                        temp1 = "Multiply the {TARGET} by";
                        break;

                    case SRActions.AppendStr:
                        temp1 = "Suffix the {TARGET} with";
                        break;

                    case SRActions.PrefixStr:
                        temp1 = "Prefix the {TARGET} with";
                        break;

                    // These actions leave temp1 empty. Any value clause below then starts with a
                    // space and has no verb, and the Replace further down has no {TARGET} to fill.
                    case SRActions.AddCustomValue:
                    case SRActions.Decrease:
                    case SRActions.Increment:
                    case SRActions.None:
                    default:
                        break;
                }

                // Each value source is checked on its own and appended when non-null. If more than
                // one is set, their clauses run together in this order: custom function, lookup
                // table, standard value, virtual function.
                if( Rule.CustomValueFunction != null )
                {
                    temp1 = temp1 + " the return value of the " + Rule.CustomValueFunction.Name + " custom function";
                }

                if( Rule.LookupTable != null )
                {
                    temp1 = temp1 + " the return value of the " + Rule.LookupTable.Name + " look up table";
                }

                // A standard value is quoted literally. Equal with StandardValue 12 gives "Set the
                // {TARGET} equal to \"12\"".
                if( Rule.StandardValue != null )
                    temp1 = temp1 + " \"" + Rule.StandardValue + "\"";

                if( Rule.VirtualFunction != null )
                {
                    temp1 = temp1 + " the return value of the " + Rule.VirtualFunction.FunctionName + " function";

                    // The arguments are joined with " and". Args {"A","B"} add " with arguments of
                    // A and B", with a double space, because both the prefix and each argument
                    // carry a space.
                    if( Rule.VirtualFunctionArgs.Length > 0 )
                    {
                        temp1 = temp1 + " with arguments of ";

                        for( int i = 0; i < Rule.VirtualFunctionArgs.Length; i++ )
                        {
                            if( i > 0 )
                            {
                                temp1 = temp1 + " and";
                            }
                            temp1 = temp1 + " " + Rule.VirtualFunctionArgs[i];
                        }
                    }
                }

                // These three assignments overwrite temp2, so when several are set, the routing
                // code wins, then the part instruction, then the assembly instruction.
                if( Rule.TargetAssmInstr != null )
                    temp2 = Rule.TargetAssmInstr.Name + " assembly instruction";

                if( Rule.TargetPartInstr != null )
                    temp2 = Rule.TargetPartInstr.Name + " part instruction";

                if( Rule.TargetRoutingCode != null )
                    temp2 = Rule.TargetRoutingCode.Name + " routing code";

                if( Rule.TargetPart != null )
                {
                    // Set, remove, copy-frame and custom part types append to temp2, for example
                    // after an instruction name. The advanced-function, by-text and required types
                    // replace temp2. Rule types not listed leave temp2 as it is.
                    switch( ( (SimpleRule)Rule ).RuleType )
                    {
                        case SimpleRuleTypes.SetPart:
                        case SimpleRuleTypes.RemovePart:
                        case SimpleRuleTypes.CopyFrame:
                        case SimpleRuleTypes.CustomPart:
                            temp2 = temp2 + " on the " + Rule.TargetPart.Name + " part";
                            break;

                        case SimpleRuleTypes.ShapeAdvancedFunction:
                        case SimpleRuleTypes.BaseUnitAdvancedFunction:
                            temp2 = " part value for the " + Rule.TargetPart.Name + " part";
                            break;

                        case SimpleRuleTypes.SetPartByText:
                        case SimpleRuleTypes.RemovePartByText:
                            temp2 = Rule.TargetPart.Name + " part ID";
                            break;

                        case SimpleRuleTypes.RequiredPart:
                        case SimpleRuleTypes.RequiredPartBOM:
                            temp2 = Rule.TargetPart.Name + " part";
                            break;
                    }
                }

                // For most types the assembly clause follows the part clause. RemoveAssembly and
                // AddAssembly replace temp2 with the assembly name alone.
                if( Rule.TargetAssembly != null )
                {
                    switch( ( (SimpleRule)Rule ).RuleType )
                    {
                        case SimpleRuleTypes.AddBOMAssembly:
                        case SimpleRuleTypes.AssemblyAdvancedFunction:
                        case SimpleRuleTypes.RequiredPart:
                        case SimpleRuleTypes.RequiredPartBOM:
                        case SimpleRuleTypes.SetPart:
                        case SimpleRuleTypes.RemovePart:
                        case SimpleRuleTypes.AddAssmInstr:
                        case SimpleRuleTypes.RemoveAssmInstr:
                        case SimpleRuleTypes.AddPartInstr:
                        case SimpleRuleTypes.RemovePartInstr:
                        case SimpleRuleTypes.ShapeAdvancedFunction:
                        case SimpleRuleTypes.BaseUnitAdvancedFunction:
                        case SimpleRuleTypes.SetPartByText:
                        case SimpleRuleTypes.RemovePartByText:
                        case SimpleRuleTypes.CopyFrame:
                        case SimpleRuleTypes.CustomPart:
                            temp2 = temp2 + " on the " + Rule.TargetAssembly.Name + " assembly";
                            break;

                        case SimpleRuleTypes.RemoveAssembly:
                        case SimpleRuleTypes.AddAssembly:
                            temp2 = "the " + Rule.TargetAssembly.Name + " assembly";
                            break;
                    }
                }

                // The base unit clause is always appended last, whatever RuleType is.
                if( Rule.TargetBaseUnit != null )
                    temp2 = temp2 + " on the " + Rule.TargetBaseUnit.Name + " base unit";

                // Worked example: Remove, RemovePart, part Sash, assembly Frame gives temp2 " on
                // the Sash part on the Frame assembly". The result is "Remove the  on the Sash
                // part on the Frame assembly from the BOM".
                temp1 = temp1.Replace( "{TARGET}", temp2 );
            }
            ( (SimpleRule)Rule ).Description = temp1 + " " + desc;
        }

        /// <summary>
        /// Updates a custom BOM function
        /// </summary>
        public void UpdateCustomFunction( CustomBOMFunction CustomFunction )
        {
            // Name and Description have single quotes doubled inside their literals, so both must
            // be non-null because Replace is called on them. Type is stored as the enum's integer
            // value, and the row is chosen by ID.
            StringBuilder sb = new StringBuilder();
            sb.Append( "UPDATE CustomFunctions SET Name = '" );
            sb.Append( CustomFunction.Name.Replace( "'", "''" ) );
            sb.Append( "', Description = '" );
            sb.Append( CustomFunction.Description.Replace( "'", "''" ) );
            sb.Append( "', Type = " );
            sb.Append( Convert.ToInt32( CustomFunction.Type ).ToString() );
            sb.Append( " WHERE ID = " );
            sb.Append( CustomFunction.ID.ToString() );

            this.ExecuteSQLNonQuery( oSettings.ConnectionString, sb.ToString() );
        }

        /// <summary>
        /// Removes a custom BOM function
        /// </summary>
        public void RemoveCustomFunction( int CustomFunctionID )
        {
            // A function counts as in use if it is a rule's condition or action function, or the
            // value function of a joined BOM_Rules row. The left join keeps simple rules that have
            // no BOM_Rules row. A rule matched through several BOM_Rules rows appears more than
            // once.
            DataSet dsTemp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT ID FROM SimpleRules SR LEFT OUTER JOIN BOM_Rules BR ON BR.br_SimpleRuleID = SR.ID WHERE SR.CustomConditionFunctioNID = " + CustomFunctionID.ToString() + " OR SR.CustomActionFunctionID = " + CustomFunctionID.ToString() + " OR BR.br_CustomValueFunctionID = " + CustomFunctionID.ToString() );

            // The reference check runs only when a DataSet comes back. Otherwise the method goes
            // straight on to the delete.
            if( dsTemp != null )
            {
                if( dsTemp.Tables[0].Rows.Count > 0 )
                {
                    string errorMessage = "The selected custom function cannot be removed due to its assignment to the following rules: ";

                    // The message lists the IDs separated by commas. For example, rows 4 and 9
                    // give "...following rules: 4, 9".
                    for( int i = 0; i < dsTemp.Tables[0].Rows.Count; i++ )
                    {
                        if( i == 0 )
                            errorMessage += Convert.ToString( dsTemp.Tables[0].Rows[i]["ID"] );
                        else
                            errorMessage = errorMessage + ", " + Convert.ToString( dsTemp.Tables[0].Rows[i]["ID"] );
                    }

                    // The method returns after the message. The caller gets no exception or return
                    // value to tell this outcome apart from a completed delete.
                    MessageBox.Show( errorMessage, "Edit BOM Rules", MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
                    return;
                }
            }
            this.ExecuteSQLNonQuery( oSettings.ConnectionString, "DELETE FROM CustomFunctions WHERE ID = " + CustomFunctionID.ToString() );
        }

        /// <summary>
        /// Gets a list of all custom functions
        /// </summary>
        public ArrayList GetAllCustomFunctions()
        {
            ArrayList NewList = new ArrayList();
            CustomBOMFunction NewCustom;
            DataSet dsTemp = new DataSet();

            // Only rows with Type 5 or 6 are listed, sorted by Name.
            dsTemp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT ID, Name, Type, Description FROM CustomFunctions WHERE Type = 5 OR Type = 6 ORDER BY Name" );

            foreach( DataRow var in dsTemp.Tables[0].Rows )
            {
                // The stored Type integer is cast to CustomFunctionTypes without a range check. A
                // DBNull Description becomes an empty string through ToString.
                NewCustom = new CustomBOMFunction( Convert.ToInt32( var["ID"] ), var["Name"].ToString(), (CustomFunctionTypes)Convert.ToInt32( var["Type"] ), var["Description"].ToString() );

                NewList.Add( NewCustom );
            }

            return NewList;
        }

        /// <summary>
        /// Get name of custom function
        /// </summary>
        public string GetCustomFunctionName( int ID )
        {
            // A missing row or a NULL Name both give null. The cast assumes the Name column holds
            // a string.
            object temp = this.ExecuteSQLScalar( oSettings.ConnectionString, "SELECT Name FROM CustomFunctions WHERE ID = " + ID.ToString(), string.Empty );
            if( temp != null && temp != DBNull.Value )
            {
                return (string)temp;
            }
            return null;
        }

        /// <summary>
        /// Gets a lookup table's name
        /// </summary>
        public string GetLookupTableName( int ID )
        {
            // As with custom functions, a missing lookup table or a NULL blt_Name returns null.
            object temp = this.ExecuteSQLScalar( oSettings.ConnectionString, "SELECT blt_Name FROM BOM_LookupTables WHERE blt_ID = " + ID.ToString(), string.Empty );
            if( temp != null && temp != DBNull.Value )
            {
                return (string)temp;
            }
            return null;
        }

        /// <summary>
        /// Validates and removes a look up
        /// </summary>
        /// <param name="LookUp">Look up to remove</param>
        public void RemoveLookUp( BOMLookupTable LookUp )
        {
            // A lookup is in use when any BOM_Rules row refers to it. The listed IDs are the
            // simple-rule IDs of those rows.
            DataSet dsTemp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT br_SimpleRuleID FROM BOM_Rules WHERE br_LookupTableID = " + LookUp.ID.ToString() );

            if( dsTemp != null )
            {
                if( dsTemp.Tables[0].Rows.Count > 0 )
                {
                    string errorMessage = "The selected look up could not be removed due to its assignment to the following rules: ";

                    for( int i = 0; i < dsTemp.Tables[0].Rows.Count; i++ )
                    {
                        if( i == 0 )
                            errorMessage += Convert.ToString( dsTemp.Tables[0].Rows[i]["br_SimpleRuleID"] );
                        else
                            errorMessage = errorMessage + ", " + Convert.ToString( dsTemp.Tables[0].Rows[i]["br_SimpleRuleID"] );
                    }

                    MessageBox.Show( errorMessage, "Edit BOM Rules", MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
                    return;
                }
            }

            // The attribute group is found by the lookup's Name, not by GroupID, so this depends
            // on the group having been created under that same name, as AddLookUp does.
            string temp = LookUp.Name.Replace( "'", "''" );
            // Attributes are deleted before their group because the subquery finds GroupID through
            // the group row. If the group were deleted first, these Attributes rows would stay.
            this.ExecuteSQLNonQuery( oSettings.ConnectionString, "DELETE FROM Attributes WHERE GroupID = (SELECT GroupID FROM AttributesGroup WHERE Name = '" + temp + "')" );
            this.ExecuteSQLNonQuery( oSettings.ConnectionString, "DELETE FROM AttributesGroup WHERE Name = '" + temp + "'" );
            // Questions go before the columns because their IDs are read from BOM_LookupColumns.
            // The table row is deleted last.
            this.ExecuteSQLNonQuery( oSettings.ConnectionString, "DELETE FROM SimpleRuleQuestions WHERE ID IN (SELECT blc_SimpleRuleQuestionID FROM BOM_LookupColumns WHERE blc_LookupTableID = " + LookUp.ID.ToString() + ")" );
            this.ExecuteSQLNonQuery( oSettings.ConnectionString, "DELETE FROM BOM_LookUpColumns WHERE blc_LookupTableID = " + LookUp.ID.ToString() );
            this.ExecuteSQLNonQuery( oSettings.ConnectionString, "DELETE FROM BOM_LookUpTables WHERE blt_ID = " + LookUp.ID.ToString() );
        }

        /// <summary>
        /// Adds lookup data to the database
        /// </summary>
        public bool AddLookUp( BOMLookupTable Table, BOMLookupColumnList Columns, ArrayList AttributeData )
        {
            DataSet dsTemp;
            string groupID, tableID;

            // check for uniqueness		
            string temp = Table.Name.Replace( "'", "''" );
            // A lookup name that already exists makes the method return false before anything is
            // written.
            dsTemp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT blt_ID FROM BOM_LookUpTables WHERE blt_Name = '" + temp + "'" );

            if( dsTemp.Tables[0] != null && dsTemp.Tables[0].Rows.Count > 0 )
            {
                return false;
            }

            // create an attribute group
            dsTemp = this.ExecuteSQLQuery( oSettings.ConnectionString, "INSERT INTO AttributesGroup (Name) VALUES ('" + temp + "') SELECT NewID = SCOPE_IDENTITY()" );
            // SCOPE_IDENTITY in the same batch returns the group row's new identity. It is also
            // written back to Table.GroupID, so the caller's object carries the new group.
            Table.GroupID = Convert.ToInt32( dsTemp.Tables[0].Rows[0]["NewID"] );
            groupID = Table.GroupID.ToString();

            // insert entry into look up table		
            dsTemp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT MAX(blt_ID) AS MaxID FROM BOM_LookUpTables" );
            // The next ID is MAX plus one, so a maximum of 7 gives 8. On an empty table MAX
            // returns one row holding NULL, and the ID starts at "1".
            if( dsTemp.Tables[0].Rows[0]["MaxID"] != DBNull.Value && dsTemp.Tables[0].Rows.Count > 0 )
            {
                tableID = Convert.ToString( Convert.ToInt32( dsTemp.Tables[0].Rows[0]["MaxID"] ) + 1 );
            }
            else
            {
                tableID = "1";
            }

            // The lookup row points at the new attribute group. Columns and data are then inserted
            // with the same table ID and group ID.
            this.ExecuteSQLNonQuery( oSettings.ConnectionString, "INSERT INTO BOM_LookUpTables (blt_ID, blt_Name, blt_GroupID) VALUES (" + tableID + ",'" + temp + "', " + groupID + ")" );

            // insert columns
            this.InsertLookUpColumns( Columns, tableID );

            // insert data		
            this.InsertLookUpData( AttributeData, Table.GroupID );

            // True is returned once the group, table row, columns and data have all been inserted.
            return true;
        }

        /// <summary>
        /// Gets data associated with a look up table
        /// </summary>
        public ArrayList GetLookUpData( int GroupID, int ColumnCount )
        {
            DataSet dsTemp;
            ArrayList dataList = new ArrayList();

            // Rows are sorted by fldDesc as an integer, the counter InsertLookUpData stores. This
            // keeps insertion order numerically, so 10 comes after 9 and not after 1.
            dsTemp = this.ExecuteSQLQuery( oSettings.ConnectionString, "SELECT Attr1, Attr2, Attr3, AttrValue FROM Attributes WHERE GroupID = " + GroupID.ToString() + " ORDER BY CAST(fldDesc AS INT)" );

            foreach( DataRow var in dsTemp.Tables[0].Rows )
            {
                int count = 0;
                string data = string.Empty;

                string c1;
                string c2;
                string c3;

                // NULL attribute cells are treated as empty and take no part in the interleaving
                // below.
                if( var["Attr1"] == System.DBNull.Value )
                    c1 = string.Empty;
                else
                    c1 = var["Attr1"].ToString();

                if( var["Attr2"] == System.DBNull.Value )
                    c2 = string.Empty;
                else
                    c2 = var["Attr2"].ToString();

                if( var["Attr3"] == System.DBNull.Value )
                    c3 = string.Empty;
                else
                    c3 = var["Attr3"].ToString();

                // LEGACY support code
                if( ColumnCount > 3 && !c1.Contains( "||" ) )
                {
                    c1 = c1.Replace( "^", "||" );
                }

                if( ColumnCount > 4 && !c2.Contains( "||" ) )
                {
                    c2 = c2.Replace( "^", "||" );
                }

                if( ColumnCount > 5 && !c3.Contains( "||" ) )
                {
                    c3 = c3.Replace( "^", "||" );
                }

                string[] split;

                // When all three cells are empty the loop is skipped, and data becomes "||" plus
                // AttrValue, with a leading separator.
                if( ( c3 != string.Empty ) || ( c2 != string.Empty ) || ( c1 != string.Empty ) )
                {
                    // Pass n takes piece n of Attr1, then Attr2, then Attr3. The loop stops as
                    // soon as any non-empty cell runs out of pieces, even partway through a pass.
                    // Example: Attr1 "a||d", Attr2 "b", Attr3 "c", AttrValue "v" gives
                    // "a||b||c||d||v".
                    while( true )
                    {
                        if( c1 != string.Empty )
                        {
                            split = c1.Split( new string[] { "||" }, StringSplitOptions.None );
                            if( count >= split.Length )
                                break;

                            // Only an Attr1 piece can start the string without a separator. If
                            // Attr1 is empty, the first Attr2 piece gives data a leading "||".
                            if( data.Length == 0 )
                                data = split[count];
                            else
                                data = data + "||" + split[count];
                        }

                        if( c2 != string.Empty )
                        {
                            split = c2.Split( new string[] { "||" }, StringSplitOptions.None );
                            if( count >= split.Length )
                                break;

                            data = data + "||" + split[count];
                        }

                        if( c3 != string.Empty )
                        {
                            split = c3.Split( new string[] { "||" }, StringSplitOptions.None );
                            if( count >= split.Length )
                                break;

                            data = data + "||" + split[count];
                        }
                        count++;
                    }
                }

                // AttrValue is always the last piece. A NULL value adds nothing, so that row ends
                // with its last attribute piece.
                if( var["AttrValue"] != System.DBNull.Value )
                    data = data + "||" + var["AttrValue"].ToString();

                dataList.Add( data );
            }

            return dataList;
        }

        /// <summary>
        /// Inserts look up data into the database
        /// </summary>
        private void InsertLookUpData( ArrayList AttributeData, int GroupID )
        {
            // count becomes fldDesc. It starts at 0 and rises once per row across the whole list,
            // which gives the order GetLookUpData sorts by.
            string c1, c2, c3;
            string[] split;
            Guid id;
            int count = 0;

            foreach( string var in AttributeData )
            {
                c1 = "";
                c2 = "";
                c3 = "";

                // The last piece is AttrValue. The pieces before it are dealt in turn: index 0, 3,
                // 6 to Attr1, 1, 4 to Attr2, and 2, 5 to Attr3. For example, "a||b||c||d||v"
                // stores Attr1 "a||d", Attr2 "b", Attr3 "c" and value "v". A string with no "||"
                // leaves all three attributes empty.
                split = var.Split( new string[] { "||" }, StringSplitOptions.None );

                for( int i = 0; i < split.Length - 1; i++ )
                {
                    if( ( i + 1 ) % 3 == 0 )
                    {
                        if( c3 == "" )
                            c3 = split[i];
                        else
                            c3 = c3 + "||" + split[i];
                    }
                    else if( ( i + 1 ) % 3 == 2 )
                    {
                        if( c2 == "" )
                            c2 = split[i];
                        else
                            c2 = c2 + "||" + split[i];
                    }
                    else
                    {
                        if( c1 == "" )
                            c1 = split[i];
                        else
                            c1 = c1 + "||" + split[i];
                    }
                }

                // Every row gets a new Guid as its ID. Rows are told apart by ID, and their order
                // comes from fldDesc.
                id = Guid.NewGuid();

                // Every text value has single quotes doubled. fldDesc is written as a quoted
                // number, which GetLookUpData casts back to INT for sorting.
                this.ExecuteSQLNonQuery( oSettings.ConnectionString, "INSERT INTO Attributes (ID, Attr1, Attr2, Attr3, AttrValue, fldDesc, GroupID) VALUES ('" + id.ToString() + "','" + c1.Replace( "'", "''" ) + "','" + c2.Replace( "'", "''" ) + "','" + c3.Replace( "'", "''" ) + "','" + split[split.Length - 1].Replace( "'", "''" ) + "', '" + count.ToString() + "', " + GroupID.ToString() + ")" );

                count++;
            }
        }
    }
}
