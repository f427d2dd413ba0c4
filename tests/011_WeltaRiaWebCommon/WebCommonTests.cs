/*
 * Tests the web common serialization and encryption helpers. Binary round trips cover company,
 * discount, contact and bit container data; the typed SerializationWriter and SerializationReader
 * pair is checked value by value. Other tests cover encrypted files and replies, XML serialization
 * of user and login data, version parsing, a public and private key pair, quote hashing, and the
 * WrappedDataSet conversion. Most tests serialize an object, load the result into a fresh instance
 * and compare the fields.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using Xunit;

namespace Suite.Tests
{
    public class WebCommonTests
    {
        [Fact]
        public void TwoStepCompany_BinaryRoundTrip_KeepsEveryField()
        {
            // Edge values are chosen on purpose: a non-ASCII name, an empty country, a null
            // integration ID and a negative amount with three decimals.
            var company = new TwoStepCompanyData
            {
                CompanyID = Guid.NewGuid(), ClientID = Guid.NewGuid(), CompanyName = "Nörd Glas", CompanyCountry = "",
                CompanyIntegrationID = null, OrderAckType = 3, PresetMarkupAmount = -12.345m, MaxMarkupPercentage = 99.5m,
                MarkupType = TwoStepCompanyMarkupTypes.Neither, TwoStepMarkupPct = 0.25m, WasAltered = true
            };

            var copy = new TwoStepCompanyData();
            copy.LoadBinarySerialization(company.GetBinarySerialization());

            Assert.Equal(company.CompanyID, copy.CompanyID);
            Assert.Equal(company.ClientID, copy.ClientID);
            Assert.Equal("Nörd Glas", copy.CompanyName);
            Assert.Equal("", copy.CompanyCountry);
            Assert.Null(copy.CompanyIntegrationID);
            Assert.Equal(3, copy.OrderAckType);
            Assert.Equal(-12.345m, copy.PresetMarkupAmount);
            Assert.Equal(99.5m, copy.MaxMarkupPercentage);
            Assert.Equal(company.MarkupType, copy.MarkupType);
            // TwoStepMarkupAmt is never set above, so the copy must read back null for it.
            Assert.Null(copy.TwoStepMarkupAmt);
            Assert.Equal(0.25m, copy.TwoStepMarkupPct);
            Assert.True(copy.WasAltered);
            // WasDeleted is left at its default, false, and must stay so.
            Assert.False(copy.WasDeleted);
        }

        [Fact]
        public void Lists_ShareOneStreamWithTheirItems()
        {
            // The second discount has no ID set and is marked deleted, so a default ID and a true
            // flag both cross the stream.
            var discounts = new TwoStepCompanyDiscountList
            {
                new TwoStepCompanyDiscount { DiscountID = Guid.NewGuid(), DiscountName = "A", DiscountPercentage = 5m },
                new TwoStepCompanyDiscount { DiscountName = "B", DiscountPercentage = 7.25m, WasDeleted = true }
            };
            // ClientContact writes Phone with Write and reads it back with ReadOptimizedString.
            var contacts = new ClientContactList { new ClientContact { Name = "Ann", Phone = "555-1", Email = "a@b" } };

            var discountCopy = new TwoStepCompanyDiscountList();
            discountCopy.LoadBinarySerialization(discounts.GetBinarySerialization());
            var contactCopy = new ClientContactList();
            contactCopy.LoadBinarySerialization(contacts.GetBinarySerialization());

            // Items come back in the order they were written.
            Assert.Equal(new[] { "A", "B" }, discountCopy.Select(d => d.DiscountName));
            Assert.Equal(discounts[0].DiscountID, discountCopy[0].DiscountID);
            Assert.Equal(7.25m, discountCopy[1].DiscountPercentage);
            Assert.True(discountCopy[1].WasDeleted);
            Assert.Equal("555-1", contactCopy.Single().Phone);
            Assert.Equal("a@b", contactCopy.Single().Email);
        }

        [Fact]
        public void Load_RejectsAnotherFormatVersion()
        {
            byte[] data = new TwoStepCompanyDiscount().GetBinarySerialization();
            data[4] = 2; // the version, first in the body after the 4-byte length

            // A plain Exception is expected, with the reader's own version-mismatch message.
            var ex = Assert.Throws<Exception>(() => new TwoStepCompanyDiscount().LoadBinarySerialization(data));
            Assert.Equal(SerializationReader.GetVersionMismatchMessage(), ex.Message);
        }

        [Fact]
        public void BitContainers_RoundTripPlainAndOptimizedVectors()
        {
            // Forty keys run past 32 bits; k31 and k32 sit on either side of that boundary and k39
            // is the last key.
            var keys = Enumerable.Range(0, 40).Select(i => "k" + i).ToList();
            var bits = new FENMEROBitContainerCollection(keys);
            // The chained assignment sets all four keys to true.
            bits["k0"] = bits["k31"] = bits["k32"] = bits["k39"] = true;

            // The copy is built with the same keys, since bits are addressed by key.
            var copy = new FENMEROBitContainerCollection(keys);
            copy.LoadBinarySerialization(bits.GetBinarySerialization());

            // The copy must have exactly the same keys set, compared in key order.
            Assert.Equal(keys.Where(k => bits[k]), keys.Where(k => copy[k]));
            Assert.Equal(4, keys.Count(k => copy[k]));
        }

        [Fact]
        public void Objects_ListsAndNullables_ReadBackWithTheirTypes()
        {
            var when = new DateTime(2026, 12, 14, 8, 30, 0, DateTimeKind.Local);
            // The reader holds no names or tags for values, so each read below must be in the same
            // order and of the same type as its write.
            var writer = new SerializationWriter();
            writer.WriteObject(1.5f);
            writer.WriteObject(DayOfWeek.Friday);
            // A jagged array with a null element checks that nulls inside an array survive.
            writer.WriteObject(new[] { new byte[] { 1 }, null });
            writer.WriteNullable((int?)null);
            writer.WriteNullable((double?)2.25);
            writer.Write(when);
            writer.Write(new List<int> { 3, 4 });
            writer.Write(new object[] { "a", null });
            // The dictionary uses an int key (1033) mapped to "Door".
            writer.Write(new Dictionary<int, string> { { 1033, "Door" } });

            var reader = new SerializationReader(SerializationWriter.ReturnData(writer, false));
            Assert.Equal(1.5f, (float)reader.ReadObject());
            Assert.Equal(DayOfWeek.Friday, (DayOfWeek)reader.ReadObject());
            Assert.Equal(new byte[] { 1 }, ((byte[][])reader.ReadObject())[0]);
            Assert.Null(reader.ReadNullableInt32());
            Assert.Equal(2.25, reader.ReadNullableDouble());
            Assert.Equal(when, reader.ReadDateTime());
            Assert.Equal(new List<int> { 3, 4 }, reader.ReadList<int>());
            // The object array written with "a" and null is read back as a string array.
            Assert.Equal(new[] { "a", null }, reader.ReadStringArray());
            Assert.Equal("Door", reader.ReadDictionary<int, string>()[1033]);
        }

        [Fact]
        public void EncryptedFile_WritesAndReadsBack()
        {
            // The plain and the sealed file share one Guid-based name and differ only in
            // extension.
            string plain = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".htm");
            string sealedFile = Path.ChangeExtension(plain, ".html");
            try
            {
                File.WriteAllText(plain, "<html>Fenster</html>");
                var source = new FENMEROEncryptedFile(plain);
                // The bytes written are the file's header together with its encrypted data.
                File.WriteAllBytes(sealedFile, source.EncryptedHeaderWithData);

                FENMEROEncryptedFile read;
                // LoadString returns the decrypted text and, through read, the parsed file object.
                string page = FENMEROEncryptedHelper.LoadString(sealedFile, out read);

                // The source was built from a plain file, so it reports not encrypted; the file
                // read from disk reports encrypted.
                Assert.False(source.Encrypted);
                Assert.True(read.Encrypted);
                Assert.Equal("<html>Fenster</html>", page);
                Assert.NotEqual(read.DecryptedData, read.EncryptedData);
            }
            finally
            {
                File.Delete(plain);
                File.Delete(sealedFile);
            }
        }

        [Fact]
        public void EncryptedReply_ReadsBackOnlyWithItsKey()
        {
            // The key is the 16 UTF-8 bytes of this text.
            byte[] key = Encoding.UTF8.GetBytes("session key 0123");
            var reply = new FillUserOutput { ReturnCode = ReturnCodes.Success, User = new UserData { UserName = "ann", UserID = Guid.NewGuid() } };
            // The result is Base64 text; the test decodes it below to check that the user name
            // does not show in plain.
            string sent = reply.GetSerialization(key, Encoding.UTF8);

            var received = new FillUserOutput();
            received.LoadSerialization(sent, key, Encoding.UTF8);

            Assert.DoesNotContain("ann", Encoding.UTF8.GetString(Convert.FromBase64String(sent)));
            Assert.Equal(reply.ReturnCode, received.ReturnCode);
            Assert.Equal("ann", received.User.UserName);
            Assert.Equal(reply.User.UserID, received.User.UserID);
            // Any exception type is accepted, since only the failure with another 16-byte key
            // matters.
            Assert.ThrowsAny<Exception>(() => new FillUserOutput().LoadSerialization(sent, Encoding.UTF8.GetBytes("another key 4567"), Encoding.UTF8));
        }

        [Fact]
        public void UserData_LoadedFromLegacyXml_SavesAndReadsBackAgain()
        {
            var user = new UserData();
            // Legacy XML that carries only two elements, with LastUpdate written as year-month-day
            // and a 24-hour time.
            user.LoadSerialization("<UserData><UserName>ann</UserName><LastUpdate>2026-12-14 08:30:00</LastUpdate></UserData>");

            var copy = new UserData();
            // The text the legacy load produced is saved with the current format and loaded again
            // into a fresh object.
            copy.LoadSerialization(user.GetSerialization());

            Assert.Equal("ann", copy.UserName);
            Assert.Equal(new DateTime(2026, 12, 14, 8, 30, 0), copy.LastUpdate);
        }

        [Fact]
        public void Version_WithALargeRevision_KeepsTheRevision()
        {
            // The revision 40000 is above 32767, the largest signed 16-bit value, and must come
            // back unchanged.
            Assert.Equal(new Version(5, 2, 3, 40000), ZALDETIA.Versioning.ApplicationVersioning.CreateVersionFromText("5.2.3.40000"));
        }

        [Fact]
        public void LoginReply_CarriesTheSessionKeyEncrypted()
        {
            var login = new AuthenticateUserAppOutputParams { UserID = Guid.NewGuid() };
            // Session is already there on a new instance, so its fields are set without creating
            // it.
            login.Session.SessionID = "S-1";
            login.Session.EncryptionKey = new byte[] { 9, 8, 7, 6, 5 };
            string xml = login.GetSerialization();

            var copy = new AuthenticateUserAppOutputParams();
            copy.LoadSerialization(xml);

            // The key's Base64 form must not appear in the XML, yet the copy must still get the
            // same bytes back.
            Assert.DoesNotContain(Convert.ToBase64String(login.Session.EncryptionKey), xml);
            Assert.Equal(login.UserID, copy.UserID);
            Assert.Equal("S-1", copy.Session.SessionID);
            Assert.Equal(login.Session.EncryptionKey, copy.Session.EncryptionKey);
        }
    
        [Fact]
        public void KeyContainer_PrivateKeyOpensWhatThePublicKeySealed()
        {
            // One container supplies the engine and both keys; the session key is a fresh Guid's
            // 16 bytes.
            var client = new AsymmetricKeyContainer(1024);
            byte[] sessionKey = Guid.NewGuid().ToByteArray();

            Data sealedKey = client.Engine.Encrypt(new Data(sessionKey), client.PublicKey);

            Assert.Equal(sessionKey, client.Engine.Decrypt(sealedKey, client.PrivateKey).Bytes);
        }

        [Fact]
        public void QuoteHash_DependsOnTextAndEncodingVersion()
        {
            // The hash text is 32 characters; changing one letter or the encoding version must
            // change it.
            string hash = Hash.CalculateQuoteHashAsText("Tür", QuoteHashCodeType.UnitConfiguration, QuoteHashCodeTypeVersion.UTF8);

            Assert.Equal(32, hash.Length);
            Assert.NotEqual(hash, Hash.CalculateQuoteHashAsText("Tur", QuoteHashCodeType.UnitConfiguration, QuoteHashCodeTypeVersion.UTF8));
            Assert.NotEqual(hash, Hash.CalculateQuoteHashAsText("Tür", QuoteHashCodeType.UnitConfiguration, QuoteHashCodeTypeVersion.Legacy));
        }
    
        [Fact]
        public void WrappedDataSet_CrossesBinarySerialization()
        {
            var table = new System.Data.DataTable("Quotes");
            table.Columns.Add("Name");
            table.Columns.Add("Total", typeof(decimal));
            table.Rows.Add("Q-1", 12.5m);
            var set = new System.Data.DataSet();
            set.Tables.Add(table);
            var formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            var stream = new MemoryStream();

            // The DataSet is converted to WrappedDataSet for the formatter, and the result is
            // converted back to DataSet on assignment.
            formatter.Serialize(stream, (WrappedDataSet)set);
            stream.Position = 0;
            System.Data.DataSet copy = (WrappedDataSet)formatter.Deserialize(stream);

            Assert.Equal("Q-1", copy.Tables["Quotes"].Rows[0]["Name"]);
            // The decimal column keeps its type, so 12.5m compares equal.
            Assert.Equal(12.5m, copy.Tables["Quotes"].Rows[0]["Total"]);
        }
    }
}
