/*
 * Exercises three parts of the BOM generator logic. The first is writing table signatures to XML,
 * reading them back and listing the differences between two signature sets. The second is a
 * threaded task whose status dialog shows progress sent from its worker thread. The third is a
 * list of database signatures sorted by a named property in either direction.
 */
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.BOMGenerator.Logic;
using ZALDETIA.BOMGenerator.Logic.DataObjects.Other;
using Xunit;

namespace Suite.Tests
{
    public class BOMGeneratorLogicTests
    {
        // The BOM generator's helper on its local settings, with a database that isn't there.
        private static AdvancedHelperClass Helper()
        {
            HelperClassSettings settings = new HelperClassSettings { ConnectionString = "Data Source=127.0.0.1,1;Initial Catalog=BOM;Connect Timeout=1" };
            return new AdvancedHelperClass(settings);
        }

        /// <summary>
        /// Builds one table, Parts, with two columns; only the status column's data type varies, so
        /// lists built with different types differ in that one column.
        /// </summary>
        private static TableSignatureList Signatures(string statusType)
        {
            TableSignature table = new TableSignature { ID = "Parts", TableName = "BOM_Parts", TableType = "User", CreateOrder = 2, CreateStatement = "CREATE TABLE BOM_Parts" };
            table.Columns.Add(new ColumnSignature { ColumnName = "prt_ID", OrdinalPosition = 1, IsNullable = false, DataType = "int" });
            table.Columns.Add(new ColumnSignature { ColumnName = "prt_Status", OrdinalPosition = 2, IsNullable = true, DataType = statusType });
            TableSignatureList list = new TableSignatureList();
            list.Add(table);
            return list;
        }

        [Fact]
        public void TheSignatureFileIsReadBackAndTheIntegrityCompareReportsABrokenColumn()
        {
            AdvancedHelperClass helper = Helper();

            // Round trip: the list is written to signature XML and read back into a new list.
            TableSignatureList read = helper.CreateTableSignaturesFromExistingSignatureFile(helper.CreateTableSignatureXML(Signatures("nvarchar")), "1.0.0.1");

            TableSignature parts = read["Parts"];
            Assert.Equal("BOM_Parts", parts.TableName);
            Assert.Equal(2, parts.CreateOrder);
            Assert.Equal(2, parts.Columns.Count);
            Assert.True(parts.Columns["prt_Status"].IsNullable);
            Assert.Equal("int", parts.Columns["prt_ID"].DataType);
            Assert.DoesNotContain("does not match", helper.GenerateSignatureFileDifferences(read, Signatures("nvarchar")));

            // With nvarchar against int, the report names Parts and prt_Status and is expected to
            // leave the unchanged prt_ID out.
            string differences = helper.GenerateSignatureFileDifferences(read, Signatures("int"));
            Assert.Contains("(Parts)(prt_Status) Column Signature Data Type in Signature 1 does not match that of Signature 2", differences);
            Assert.DoesNotContain("prt_ID", differences);
        }

        [Fact]
        public void TheThreadedTaskDialogShowsTheProgressOfItsLevelsOnly()
        {
            // Declared as null first because a local cannot be used in its own initializer, and
            // the thread's lambda reads it; the assignment is done before StartTask runs the
            // lambda.
            ThreadedTask task = null;
            task = new ThreadedTask(new Thread(() =>
            {
                // The value 4 and the text Parts sent here are what the second level's bar and
                // label are expected to show.
                task.UpdateStatusDialog(StatusLevel.Second, 0, 10, 4, "Parts");
                // A dialog of two levels has no third: that update is left out.
                task.UpdateStatusDialog(StatusLevel.Third, 0, 10, 7, "Instructions");
            }), TaskDialogDetail.TwoStatusDetails);

            task.StartTask();
            // Pumps Windows messages on this thread while the worker runs, and once more after it
            // ends, so any updates the dialog posts to this thread are handled before the checks.
            while (task.WorkerThread.IsAlive)
                Application.DoEvents();
            Application.DoEvents();

            Form dialog = task.StatusDialog;
            Assert.Equal("Parts", dialog.Controls["SecondStatusMessage"].Text);
            Assert.Equal(4, ((ProgressBar)dialog.Controls["SecondStatusBar"]).Value);
            Assert.Null(dialog.Controls["ThirdStatusMessage"]);
            task.StatusDialog.CloseTaskDialog();
        }

        [Fact]
        public void ASortableCollectionSortsOnTheNamedColumnInEitherOrder()
        {
            DatabaseSignatureList versions = new DatabaseSignatureList();
            foreach (string version in new[] { "1.2.0.0", "1.10.0.0", "1.9.3.0" })
                versions.Add(new DatabaseSignature { Version = version });

            versions.SortColumn = "NumericalVersion";
            versions.SortingOrder = GenericComparer.SortOrder.Descending;
            versions.Sort();
            Assert.Equal(new[] { "1.10.0.0", "1.9.3.0", "1.2.0.0" }, new[] { versions[0].Version, versions[1].Version, versions[2].Version });

            versions.SortingOrder = GenericComparer.SortOrder.Ascending;
            versions.Sort();
            Assert.Equal("1.2.0.0", versions[0].Version);
        }
    }
}
