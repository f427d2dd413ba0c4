using System.Collections.Generic;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI;

namespace Suite.Tests
{
    public class Mends74Tests
    {
        // A client edited where no warranties are set up (the editor hides its warranty list) is saved with the
        // warranties it already had.
        [Fact]
        public void ClientKeepsItsWarrantiesWhenNoneAreOffered()
        {
            using (var associations = new WarrantyAssociations())
            {
                associations.Initialize(null, new List<int> { 3, 7 }, new WarrantyList());

                Assert.Equal(new[] { 3, 7 }, associations.AssociatedWarranties);
            }
        }
    }
}
