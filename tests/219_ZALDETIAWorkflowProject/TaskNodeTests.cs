using System.Drawing;
using ZALDETIA.CommonLibrary;
using ZALDETIA.WorkflowProject;
using Xunit;

namespace Suite.Tests
{
    public class TaskNodeTests
    {
        // Moving or stretching a task on the workflow diagram (one 50-unit cell a day, one a row) moves the task itself:
        // its start day, row and length follow the node's bounds.
        [Fact]
        public void MovedNodeMovesItsTask()
        {
            var task = new WorkflowTask { Type = TaskTypes.CustomMessage, StartDay = 1, Length = 1, Required = true };
            var node = new TaskNode(50, 50, new PointF(50, 0), false) { Tag = task };

            node.SetBounds(new RectangleF(200, 100, 150, 50));

            Assert.Equal(4, task.StartDay);
            Assert.Equal(2, task.Row);
            Assert.Equal(3, task.Length);
        }
    }
}
