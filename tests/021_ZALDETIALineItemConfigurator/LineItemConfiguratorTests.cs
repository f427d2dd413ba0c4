using System;
using System.Threading;
using WeltaRia;
using ZALDETIA.CallOldParadigm;
using Xunit;

namespace Suite.Tests
{
    public class LineItemConfiguratorTests
    {
        // The quote copies a custom line item: the configurator call loads the line item configurator by its settings entry
        // (the assembly the about box knows as LineItemConfigurator.dll), and the copy comes back as the next item, its
        // configuration's check digit recomputed.
        [Fact]
        public void CopyingALineItem_LoadsTheConfiguratorByItsEntry_AndGivesTheNextItemBack()
        {
            using (var settings = new LineConfiguratorSettings(new Guid("5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0302")))
            {
                var line = settings.Line("Custom trim");
                line.ItemID = 7;
                line.UnitConfiguration = "<CustomLine><LineItemBOMs /></CustomLine>";
                var copy = new CallConfiguratorCopyParams { LineItemMaster = line, UseThreadedDialog = false };

                Assert.True(settings.Call.UpdateLIMForCopy(copy), copy.ErrorMessage);
                Assert.Equal("Custom trim", copy.LineItemMaster.Description);
                Assert.Equal(8, copy.LineItemMaster.ItemID);
                Assert.Equal(copy.LineItemMaster.UnitConfiguration.Length, copy.LineItemMaster.UnitConfigurationHashCheckDigit);
            }
        }

        // The quote adds a custom line: the configurator call opens the line item window in the configurator's own domain
        // (its form looks its product codes up in its assembly's folder, whose path has no backslash under Mono), and the
        // user cancels it, as the display's user clicks its Cancel button.
        [Fact]
        public void ANewCustomLine_OpensTheLineItemWindow_WhichTheUserCancels()
        {
            using (var settings = new LineConfiguratorSettings(new Guid("5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0302")))
            {
                bool opened = false, returned = false;
                var user = new Thread(() =>
                {
                    while (!returned && !opened)
                    {
                        LoginToMainWindowTests.Run("xdotool", "search --name \"^Custom line item$\"", out string window);
                        if (!(opened = window != string.Empty))
                            Thread.Sleep(500);
                    }
                    if (opened)
                        LoginToMainWindowTests.Click("Cancel");
                });
                user.Start();
                var add = new CallConfiguratorNewParams { LineItemMaster = settings.Line(string.Empty) };

                Assert.False(settings.Call.NewLineItemMasterSingle(add));
                returned = true;
                user.Join();
                Assert.True(opened, add.ErrorMessage);
            }
        }
    }
}
