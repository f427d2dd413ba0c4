using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using ZALDETIA.WorkflowProject;

namespace Suite.Tests
{
    public class WorkflowEditFormsTests
    {
        static object Call(object form, string method, params object[] args)
        {
            return form.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, args);
        }

        // A task whose type the list does not offer (a new task is a CustomMessage, which only custom processes list)
        // opens with no type selected; accepting it keeps the task's type instead of crashing the dialog.
        [Fact]
        public void AcceptingATaskWithNoTypeSelectedKeepsItsType()
        {
            var task = new ZALDETIA.CommonLibrary.Task();
            using (var form = new FormEditTask(task, false, false, false, false))
            {
                Assert.Null(ServerLogsTests.Field<ComboBox>(form, "cmbxType").SelectedItem);
                ServerLogsTests.Field<TextBox>(form, "txtName").Text = "Check measurements";

                Call(form, "btnAccept_Click", form, EventArgs.Empty);

                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal("Check measurements", task.Name);
                Assert.Equal(TaskTypes.CustomMessage, task.Type);
            }
        }

        // Copying another workflow's setup into the workflow being edited keeps the edited workflow's ID, so saving it
        // writes the edited workflow and leaves the one copied from as it was.
        [Fact]
        public void CopyingFromAnotherWorkflowKeepsTheEditedWorkflowsID()
        {
            string dir = Path.Combine(Path.GetTempPath(), "wf-" + Guid.NewGuid().ToString("N"));
            var data = new Mock<ARemoteDataAccessSQL> { DefaultValue = DefaultValue.Mock };
            data.Setup(d => d.GetAllTasks(false)).Returns(new TaskList());
            data.Setup(d => d.GetAllWorkflowGroups()).Returns(new WorkflowGroupList());
            var app = ServerLogsTests.App(dir, data.Object);
            app.DataAccess = data.Object;
            app.User = new clsUser { Manufacturer = true };

            var edited = new Workflow { WorkflowID = 7, Name = "Patio doors" };
            edited.AddStep(new WorkflowStep { Name = "Engineering", NumDays = 1 });
            var source = new Workflow { WorkflowID = 3, Name = "Windows" };
            source.AddStep(new WorkflowStep { Name = "Drafting", NumDays = 2 });

            using (var form = new FormEditWorkflow(edited, new Dictionary<Guid, string>(), new BusinessSegmentList(),
                new OrderTypeList(), true, true, app))
            {
                Call(form, "CopyWorkflow", source);

                Assert.Equal(7, form.Workflow.WorkflowID);
                Assert.NotNull(form.Workflow.Steps["Drafting"]);
                Assert.Equal(3, source.WorkflowID);
            }
            Directory.Delete(dir, true);
        }
    }
}
