/*
 * Opens the client price books form over a Moq data access whose GetClientPriceBooks returns two
 * associated books, the first marked default, plus empty restricted and all-clients lists. The
 * default book is selected, the private remove and save handlers are run by reflection, and the
 * dictionary passed to SaveClientToPriceBooks is captured; only the remaining book may be in it.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using Xunit;
using ZALDETIA.AdministrativeUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class ClientPriceBooksDefaultTests
    {
        // A client's price books: removing the client's default book and saving leaves that book out of the saved
        // associations instead of adding it back as the default.
        [Fact]
        public void RemovingTheDefaultBookDoesNotSaveItBack()
        {
            Guid clientId = Guid.NewGuid();
            var spring = new clsPriceBook { ID = 7, Name = "Spring", AvailableForAllClients = false, IsDefault = true };
            var autumn = new clsPriceBook { ID = 9, Name = "Autumn", AvailableForAllClients = false };
            var associated = new clsPriceBookList { spring, autumn };
            var restricted = new clsPriceBookList();
            var allClients = new clsPriceBookList();
            var data = new Mock<ARemoteDataAccessSQL> { DefaultValue = DefaultValue.Mock };
            // Moq hands the out arguments the values these variables hold at setup, so the form
            // receives these three lists.
            data.Setup(d => d.GetClientPriceBooks(clientId, out associated, out restricted, out allClients));
            Dictionary<int, int> saved = null;
            data.Setup(d => d.SaveClientToPriceBooks(clientId, It.IsAny<Dictionary<int, int>>()))
                .Callback<Guid, Dictionary<int, int>>((id, books) => saved = books);

            using (var form = new FormClientPriceBooks(data.Object, clientId, null))
            {
                void Call(string name) => typeof(FormClientPriceBooks).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(form, new object[] { form, EventArgs.Empty });
                var list = (ListBox)typeof(FormClientPriceBooks).GetField("lstAssociatedPriceBooks", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                // Selection is by object, so the list must hold this same clsPriceBook instance.
                list.SelectedItem = spring;
                Call("butRemove_Click");
                Call("butSave_Click");
            }

            // Keys are book IDs: 9 remains with value 0 and the default book 7 is absent; the
            // dictionaries are compared entry by entry.
            Assert.Equal(new Dictionary<int, int> { { 9, 0 } }, saved);
        }
    }
}
