/*
 * Builds an application object from a temporary folder that holds only an encrypted configuration
 * naming one remote server and an empty IP configuration, with local data access skipped. It then
 * calls EditItemShared's private CreateCustomForm through reflection and checks that the result is
 * the BaseSpecialOrder form.
 */
using System;
using System.IO;
using System.Reflection;
using Xunit;
using WeltaRia.SpecialOrder;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.UpdatePK;

namespace Suite.Tests
{
    public class EditItemSharedTests
    {
        // With no special order assembly configured, editing a special line opens the built-in special order form.
        [Fact]
        public void UsesTheBuiltInSpecialOrderFormWhenNoneIsConfigured()
        {
            string dir = Path.Combine(Path.GetTempPath(), "edit-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                // Both configuration files are written before clsApplicationConfiguration is built
                // from the folder.
                new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
                File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
                var app = new clsApplicationObject(new ApplicationObjectCreationParams
                    { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
                var shared = new EditItemShared(app, null, null);

                // Invoke with null arguments matches the parameterless private method; if the
                // method is renamed, GetMethod returns null and the call throws a
                // NullReferenceException.
                object form = typeof(EditItemShared).GetMethod("CreateCustomForm", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(shared, null);

                Assert.IsType<BaseSpecialOrder>(form);
                ((IDisposable)form).Dispose();
            }
            finally
            {
                // Runs even when an assert fails, removing the folder and every file in it.
                Directory.Delete(dir, true);
            }
        }
    }
}
