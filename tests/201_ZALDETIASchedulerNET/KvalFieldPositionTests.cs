/*
 * Reaches the internal instruction and builder types of the Kval machine integration through
 * reflection. The test parses one location into an instruction, gives it a value, adds it to a
 * builder and checks the integration text produced.
 */
using System;
using System.Reflection;
using Xunit;

namespace Suite.Tests
{
    public class KvalFieldPositionTests
    {
        // A line's first field is written at its own column, so "KVAL.1.5.3" puts its value at column 5.
        [Fact]
        public void TheFirstFieldOfALineStartsAtItsPosition()
        {
            Assembly kval = Assembly.Load("ZALDETIA.SchedulerNET.KvalMachineIntegration");
            // A "+" in the type name denotes a nested type, and passing true makes GetType throw
            // if the type is missing.
            Type instructionType = kval.GetType("ZALDETIA.SchedulerNET.KvalMachineIntegration+KvalInstruction", true);
            Type builderType = kval.GetType("ZALDETIA.SchedulerNET.KvalMachineIntegration+KvalIntegrationBuilder", true);
            // Passing true lets Activator call a non-public parameterless constructor.
            object instruction = Activator.CreateInstance(instructionType, true);
            instructionType.GetMethod("ParseLocation").Invoke(instruction, new object[] { "KVAL.1.5.3" });
            instructionType.GetProperty("Value").SetValue(instruction, "ABC");
            object builder = Activator.CreateInstance(builderType, true);
            // The array holds the single instruction as the one argument to AddInstruction.
            builderType.GetMethod("AddInstruction").Invoke(builder, new[] { instruction });

            string output = (string)builderType.GetMethod("GetIntegration").Invoke(builder, null);

            // Column 5 counts from 1, so four spaces come before "ABC", and the line ends with one
            // newline.
            Assert.Equal("    ABC" + Environment.NewLine, output);
        }
    }
}
