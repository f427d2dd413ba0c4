using Xunit;
using ZALDETIA.ApplicationConfiguration.CustomProcess;

namespace Suite.Tests
{
    public class CustomProcessUsersTests
    {
        // A user of a special order step is found by the user name as it is stored, capitals and all.
        [Fact]
        public void AStepsUserIsFoundByTheNameAsStored()
        {
            var steps = new CustomProcessStepList();
            steps.LoadSerialization(
                "<CustomProcess><Steps><Step Name=\"Review\" EmailEvery=\"0\" WaitingStatus=\"1\" TargetStatus=\"2\" WaitingName=\"Waiting\" FinalStep=\"false\">" +
                "<Actions/><Users><User Name=\"JSmith\" Email=\"true\" ReadOnly=\"true\"/></Users></Step></Steps></CustomProcess>");

            CustomProcessStep step = (CustomProcessStep)steps.GetByIndex(0);
            CustomProcessUser user = step.Users["JSmith"];

            Assert.NotNull(user);
            Assert.True(user.ReadOnlyView);
            Assert.Single(step.Users);
        }
    }
}
