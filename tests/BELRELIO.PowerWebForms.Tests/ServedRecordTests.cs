/*
 * Tests drive the served PWFDataServices.asmx and the layout pages against an in-memory farm built
 * from the list XML constants below. Each test opens its own ServedFarm in a using block, so every
 * test starts from the same seeded items and disposes its farm at the end. Requests go out over
 * SOAP or JSON, or as form posts. Replies are read back through the Ns-qualified helpers.
 * StoredItem and Stored read farm.Farm directly, so asserts can check what was persisted and not
 * only what was answered.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Xunit;

namespace BELRELIO.PowerWebForms.Tests
{
    /// <summary>Records, attachments and documents through the served server, over SOAP, JSON and the pages' posts.</summary>
    public class ServedRecordTests
    {
        /// <summary>
        /// Namespace of every element in the service's replies; the reply helpers pass it to
        /// XName.Get, so a change here must match the namespace the served service answers in.
        /// </summary>
        private const string Ns = "http://forms-services.example/";
        private const string Asmx = "PWFDataServices.asmx";
        /// <summary>
        /// Customers seeds items 1 and 2, so anything inserted into a copy of this list gets ID 3
        /// next, as CopiesUpdatesAndDeletesInAnotherFarm expects.
        /// </summary>
        private const string Customers = @"<List Id='{11111111-2222-3333-4444-555555555555}' Title='Customers' Url='Lists/Customers'>
  <Fields><Field Name='City' DisplayName='City' Type='Text' /></Fields>
  <Items><Item ID='1'><Value Field='Title'>Acme</Value><Value Field='City'>Athens</Value></Item>
    <Item ID='2'><Value Field='Title'>Globex</Value><Value Field='City'>Berlin</Value></Item></Items></List>";
        /// <summary>
        /// Orders carries a lookup to Customers, an Open view whose ViewFields leave out Status,
        /// two stored versions of item 1 with an attachment, a folder item 4 named Archive, and
        /// item 5 inside it; the tests' expected counts, sums and next IDs are all traced from
        /// these five items.
        /// </summary>
        private const string Orders = @"<List Id='{22222222-2222-3333-4444-555555555555}' Title='Orders' Url='Lists/Orders'>
  <Fields><Field Name='Customer' DisplayName='Customer' Type='Lookup' List='Customers' ShowField='Title' />
    <Field Name='Amount' DisplayName='Amount' Type='Number' /><Field Name='Status' DisplayName='Status' Type='Text' /></Fields>
  <Views><View Name='Open' ID='{33333333-2222-3333-4444-555555555555}'><Query><Where><Eq><FieldRef Name='Status' /><Value Type='Text'>Open</Value></Eq></Where></Query>
    <ViewFields><FieldRef Name='Title' /><FieldRef Name='Amount' /></ViewFields></View></Views>
  <Items>
    <Item ID='1'><Value Field='Title'>O1</Value><Value Field='Customer'>1;#Acme</Value><Value Field='Amount'>10</Value><Value Field='Status'>Open</Value>
      <Value Field='owshiddenversion'>2</Value><Value Field='Modified'>2024-02-01T10:00:00</Value><Value Field='Editor'>7;#Alice Smith</Value>
      <Versions><Version VersionId='512'><Value Field='Title'>O1 draft</Value><Value Field='Amount'>8</Value><Value Field='Status'>Open</Value>
          <Value Field='Modified'>2024-01-01T10:00:00</Value><Value Field='Editor'>8;#Bob Jones</Value></Version>
        <Version VersionId='1024'><Value Field='Title'>O1</Value><Value Field='Amount'>10</Value><Value Field='Status'>Open</Value>
          <Value Field='Modified'>2024-02-01T10:00:00</Value><Value Field='Editor'>7;#Alice Smith</Value></Version></Versions>
      <Attachments><Attachment Name='note.txt'>aGVsbG8=</Attachment></Attachments></Item>
    <Item ID='2'><Value Field='Title'>O2</Value><Value Field='Customer'>2;#Globex</Value><Value Field='Amount'>20</Value><Value Field='Status'>Closed</Value></Item>
    <Item ID='3'><Value Field='Title'>O3</Value><Value Field='Customer'>1;#Acme</Value><Value Field='Amount'>5</Value><Value Field='Status'>Open</Value></Item>
    <Item ID='4' FSObjType='1'><Value Field='FileLeafRef'>Archive</Value><Value Field='Title'>Archive</Value></Item>
    <Item ID='5' Dir='Archive'><Value Field='Title'>O5</Value><Value Field='Customer'>2;#Globex</Value><Value Field='Amount'>1</Value><Value Field='Status'>Closed</Value></Item>
  </Items></List>";
        /// <summary>
        /// A moderated document library with one file item, used as the template and copy source in
        /// the document tests.
        /// </summary>
        private const string Documents = @"<List Id='{44444444-2222-3333-4444-555555555555}' Title='Documents' Url='Shared Documents' BaseType='DocumentLibrary' EnableModeration='TRUE'>
  <Items><Item ID='1'><Value Field='FileLeafRef'>template.txt</Value><Value Field='Title'>Template</Value><File>dGVtcGxhdGU=</File></Item></Items></List>";

        /// <summary>
        /// The "{0}" placeholder for the list URL is left in the string and filled by Soap; the
        /// list name or ID is inserted as raw XML text.
        /// </summary>
        private static string Call(string listXml) { return "<ListUrl>{0}</ListUrl><ListIdOrName>" + listXml + "</ListIdOrName>"; }

        private static XElement Soap(ServedFarm farm, string method, string parameters)
        {
            // Replace swaps every "{0}" in the parameters, so calls with both a source and a
            // target URL written as "{0}" point at the same farm; other braces such as
            // "{ParentID}" are left untouched.
            return farm.Soap(Asmx, Ns, method, parameters.Replace("{0}", farm.Url));
        }

        private static string Value(XElement item, string name)
        {
            return item.Descendants(XName.Get("ListItemValue", Ns)).Where(v => (string)v.Attribute("Name") == name).Select(v => v.Value).FirstOrDefault();
        }

        private static string[] Titles(XElement result)
        {
            // Titles come back in the reply's document order, so the array asserts also check the
            // sort the service applied.
            return result.Descendants(XName.Get("ListItem", Ns)).Select(i => Value(i, "Title")).ToArray();
        }

        private static string Error(XElement result)
        {
            // Yields "" both when the reply has no ErrorMessage element and when it is empty, so
            // Equal("", Error(...)) accepts either form of success.
            return (string)result.Descendants(XName.Get("ErrorMessage", Ns)).FirstOrDefault() ?? "";
        }

        /// <summary>
        /// Takes alternating names and values; an odd count throws IndexOutOfRangeException on the
        /// missing value. Names and values are pasted in without escaping, so they must already be
        /// valid XML text.
        /// </summary>
        private static string Item(params string[] nameValues)
        {
            var values = new StringBuilder();
            for (int i = 0; i < nameValues.Length; i += 2)
                values.Append("<ListItemValue Name='" + nameValues[i] + "'>" + nameValues[i + 1] + "</ListItemValue>");
            return "<Values>" + values + "</Values>";
        }

        private static string Spec(string field, string value, string op = "Equals", string type = "Text", string clause = "AND")
        {
            // Builds one search condition; with the defaults it is a text Equals joined to the
            // next condition by AND.
            return "<SearchSpec><FieldName>" + field + "</FieldName><FieldValue>" + value + "</FieldValue><Operator>" + op + "</Operator><Type>" + type + "</Type><Clause>" + clause + "</Clause></SearchSpec>";
        }

        private static XElement StoredItem(ServedFarm farm, string list, int id)
        {
            // Reads the farm's stored XML and not the service, so asserts see what was persisted.
            // First throws if the list title is unknown; a missing item yields null, which the
            // deletion asserts use.
            return farm.Farm.Descendants("List").First(l => (string)l.Attribute("Title") == list).Element("Items").Elements("Item").FirstOrDefault(i => (int)i.Attribute("ID") == id);
        }

        private static string Stored(ServedFarm farm, string list, int id, string field)
        {
            // Returns null when the item lacks the field, but throws NullReferenceException when
            // the item itself is missing.
            return StoredItem(farm, list, id).Elements("Value").Where(v => (string)v.Attribute("Field") == field).Select(v => v.Value).FirstOrDefault();
        }

        [Fact]
        public void LoadRecordAnswersOverSoapAndJson()
        {
            using (var farm = new ServedFarm(Customers))
            {
                // Writes the URL inline instead of using Call, and versionNo 0 asks for the
                // current item rather than a stored version.
                XElement soap = farm.Soap("PWFDataServices.asmx", Ns, "LoadRecord",
                    "<ListUrl>" + farm.Url + "</ListUrl><ListIdOrName>Customers</ListIdOrName><ID>1</ID><versionNo>0</versionNo>");
                Assert.Contains(soap.Descendants(XName.Get("ListItemValue", Ns)), v => (string)v.Attribute("Name") == "City" && v.Value == "Athens");

                // The same call over JSON; the ID is sent as a string while versionNo is a number.
                string json = farm.Json("PWFDataServices.asmx", "LoadRecord", "{\"ListUrl\":\"" + farm.Url + "\",\"ListIdOrName\":\"Customers\",\"ID\":\"1\",\"versionNo\":0}");
                Assert.Contains("\"Value\":\"Acme\"", json);
            }
        }

        [Fact]
        public void LoadsVersionsAttachmentsAndHistory()
        {
            using (var farm = new ServedFarm(Customers + Orders))
            {
                // versionNo 512 selects the Version whose VersionId is 512, whose Title is "O1
                // draft", instead of the current "O1".
                Assert.Equal("O1 draft", Value(Soap(farm, "LoadRecord", Call("Orders") + "<ID>1</ID><versionNo>512</versionNo>"), "Title"));
                XElement attachments = Soap(farm, "LoadRecordAttachments", Call("Orders") + "<ID>1</ID>");
                // The expected path is the farm URL, then the list's Url, then Attachments, the
                // item ID and the file name.
                Assert.Equal(farm.Url + "Lists/Orders/Attachments/1/note.txt", (string)attachments.Descendants(XName.Get("FullPath", Ns)).Single());
                Assert.Equal("5", (string)attachments.Descendants(XName.Get("Size", Ns)).Single());

                XElement history = Soap(farm, "GetFieldValueHistory", Call("Orders") + "<ID>1</ID><fieldName>Amount</fieldName><count>0</count><dateDescending>true</dateDescending>");
                // count 0 still returns both stored versions; with dateDescending the February
                // version (10) precedes the January one (8).
                Assert.Equal(new[] { "10", "8" }, history.Descendants(XName.Get("ListItemValueHistory", Ns)).Select(h => h.Value.Trim()).ToArray());
                // count 1 with ascending dates keeps only the oldest version, whose Title is "O1
                // draft".
                XElement records = Soap(farm, "LoadRecordHistory", Call("Orders") + "<ID>1</ID><fieldNames><string>Title</string></fieldNames><count>1</count><dateDescending>false</dateDescending>");
                Assert.Equal(new[] { "O1 draft" }, Titles(records));
            }
        }

        [Fact]
        public void QueriesWithFiltersJoinsViewsFoldersAndAggregates()
        {
            using (var farm = new ServedFarm(Customers + Orders))
            {
                const string fields = "<FieldNames><string>ID</string><string>Title</string><string>Amount</string><string>Customer</string><string>Customers$City</string></FieldNames>";
                // Traced over the seed data: O1 (Open, 10) and O2 (Title O2) match, while O3
                // (Open, 5) and O5 (Closed, 1) do not. That result fits (Status Open AND Amount >
                // 6) OR Title O2, and sorting Amount descending gives O2 (20) before O1 (10).
                XElement andOr = Soap(farm, "Load", Call("Orders") + "<Specs>" + Spec("Status", "Open") + Spec("Amount", "6", "Greater", "Number", "OR") + Spec("Title", "O2") + "</Specs>"
                    + fields + "<viewIdOrName></viewIdOrName><sortField>Amount</sortField><sortAscending>false</sortAscending><rowLimit>0</rowLimit>");
                Assert.Equal(new[] { "O2", "O1" }, Titles(andOr));

                // The joined spec matches orders whose lookup points at Customers ID 2, which are
                // O2 and O5. rowLimit 1 under an ascending Title sort keeps only O2, whose
                // customer has City Berlin.
                XElement joined = Soap(farm, "Load", Call("Orders") + "<Specs>" + Spec("Customer=Customers.ID:ID", "2", "Equals", "Counter") + "</Specs>"
                    + fields + "<viewIdOrName></viewIdOrName><sortField>Title</sortField><sortAscending>true</sortAscending><rowLimit>1</rowLimit>");
                Assert.Equal(new[] { "O2" }, Titles(joined));
                Assert.Equal("Berlin", Value(joined, "Customers$City"));

                // With no Specs the Open view's own Where clause filters to O1 and O3. Its
                // ViewFields list only Title and Amount, so Status is absent from the reply.
                XElement view = Soap(farm, "Load", Call("Orders") + "<viewIdOrName>Open</viewIdOrName><sortField>Title</sortField><sortAscending>true</sortAscending><rowLimit>0</rowLimit>");
                Assert.Equal(new[] { "O1", "O3" }, Titles(view));
                Assert.Null(Value(view, "Status"));

                // The envelope is built by hand so that extra headers can go with it through
                // farm.Send; it repeats the view query above.
                string envelope = "<?xml version='1.0' encoding='utf-8'?><soap:Envelope xmlns:soap='http://schemas.xmlsoap.org/soap/envelope/'><soap:Body><Load xmlns='" + Ns + "'>"
                    + Call("Orders").Replace("{0}", farm.Url) + "<viewIdOrName>Open</viewIdOrName><sortAscending>true</sortAscending><rowLimit>0</rowLimit></Load></soap:Body></soap:Envelope>";
                string compressed = farm.Send(ServedFarm.Layouts + Asmx, "text/xml; charset=utf-8", Encoding.UTF8.GetBytes(envelope), "SOAPAction: \"" + Ns + "Load\"", "pfcompress: 1");
                // The compressed row is matched literally as raw text, so any change to the
                // compressed format's field order or separator breaks this assert.
                Assert.Contains("<string>0x7fffffffffffffff@O3@5@1@1@1@3</string>", compressed);

                // LoadAll must return O5, which sits inside the Archive folder, so the expected
                // result reaches items below the list root.
                string all = farm.Json(Asmx, "LoadAll", "{\"ListUrl\":\"" + farm.Url + "\",\"ListIdOrName\":\"Orders\",\"viewIdOrName\":\"\",\"sortField\":\"Title\",\"sortAscending\":true}");
                Assert.Contains("\"O5\"", all);
                // folderIDs 4 names the Archive folder item; O5 is its only child.
                Assert.Equal(new[] { "O5" }, Titles(Soap(farm, "LoadFolderItems", Call("Orders") + "<folderIDs>4</folderIDs>")));

                // Amount > 0 keeps O1, O2, O3 and O5. Grouped by Status, Closed sums O2's 20 and
                // O5's 1 to 21 over 2 items, and Open sums 10 and 5 to 15 over 2 items.
                XElement sums = Soap(farm, "LoadAggregated", Call("Orders") + "<Specs>" + Spec("Amount", "0", "Greater", "Number") + "</Specs><GroupByFields><string>Status</string></GroupByFields>"
                    + "<SummaryFields><string>Amount</string></SummaryFields><sortField>Status</sortField><sortAscending>true</sortAscending>");
                XElement closed = sums.Descendants(XName.Get("ListItem", Ns)).Single(i => Value(i, "Status") == "Closed");
                Assert.Equal(new[] { "21", "2" }, new[] { Value(closed, "Amount"), Value(closed, "__Count") });

                // Under the same filter, Open has O1 and O3, so its Count is 2.
                XElement counts = Soap(farm, "LoadCountByFieldNameAndValue", Call("Orders") + "<Specs>" + Spec("Amount", "0", "Greater", "Number") + "</Specs><GroupByFields><string>Status</string></GroupByFields>");
                Assert.Equal("2", Value(counts.Descendants(XName.Get("ListItem", Ns)).Single(i => Value(i, "Value") == "Open"), "Count"));
            }
        }

        [Fact]
        public void SavesRecordsAndRefusesAStaleVersion()
        {
            using (var farm = new ServedFarm(Customers + Orders))
            {
                // The lookup is sent as the bare ID "2" and FolderName places the item in Archive.
                // The new ID 6 follows the highest seeded ID, 5.
                string inserted = farm.Json(Asmx, "InsertRecord", "{\"ListUrl\":\"" + farm.Url + "\",\"ListIdOrName\":\"Orders\",\"Item\":{\"Values\":[{\"Name\":\"Title\",\"Value\":\"O6\"},"
                    + "{\"Name\":\"Customer\",\"Value\":\"2\"}]},\"FolderName\":\"Archive\",\"fsObjectType\":\"\"}");
                Assert.Contains("{\"Name\":\"ID\",\"Value\":\"6\"}", inserted);
                // The stored lookup gains the Title of Customers item 2, taken from the field's
                // ShowField.
                Assert.Equal("2;#Globex", Stored(farm, "Orders", 6, "Customer"));
                Assert.Equal("Archive", (string)StoredItem(farm, "Orders", 6).Attribute("Dir"));

                // owshiddenversion 2 matches item 1's seeded version, so the update is accepted.
                XElement updated = Soap(farm, "UpdateRecord", Call("Orders") + "<Item>" + Item("ID", "1", "owshiddenversion", "2", "Amount", "11") + "</Item>");
                Assert.Equal("", Error(updated));
                Assert.Equal("11", Value(updated, "Amount"));
                XElement stale = Soap(farm, "UpdateRecord", Call("Orders") + "<Item>" + Item("ID", "1", "owshiddenversion", "2", "Amount", "12") + "</Item>");
                Assert.Contains("updated by another user", Error(stale));
                Assert.Equal("11", Value(Soap(farm, "LoadRecord", Call("Orders") + "<ID>1</ID><versionNo>0</versionNo>"), "Amount"));

                string list = "<ListUrl>" + farm.Url + "</ListUrl><ListIdOrName>Orders</ListIdOrName>";
                // Calls farm.Soap directly because the list parameters already carry the real URL.
                // The commands run in order: the first insert gets ID 7, and the second insert's
                // "{ParentID}" becomes that ID, so item 8's Status reads "7". Item 3 is then
                // deleted.
                XElement batch = farm.Soap(Asmx, Ns, "UpdateBatch", "<commands>"
                    + "<DataCommand><DataItem>" + Item("Title", "O7") + "</DataItem><Action>Insert</Action>" + list + "</DataCommand>"
                    + "<DataCommand><DataItem>" + Item("Title", "O7 line", "Status", "{ParentID}") + "</DataItem><Action>Insert</Action>" + list + "</DataCommand>"
                    + "<DataCommand><DataItem>" + Item("ID", "3") + "</DataItem><Action>Delete</Action>" + list + "</DataCommand>"
                    + "</commands><continueOnError>false</continueOnError>");
                // Results are expected in the order the commands were sent.
                Assert.Equal(new[] { "Insert", "Insert", "Delete" }, batch.Descendants(XName.Get("Action", Ns)).Select(a => a.Value).ToArray());
                Assert.Equal("7", Value(Soap(farm, "LoadRecord", Call("Orders") + "<ID>8</ID><versionNo>0</versionNo>"), "Status"));
                Assert.Null(StoredItem(farm, "Orders", 3));
            }
        }

        [Fact]
        public void DeletesRecordsOneAndByQuery()
        {
            using (var farm = new ServedFarm(Customers + Orders))
            {
                // Deleting item 2 leaves items 1, 3, 4 and 5.
                Assert.Equal("", Error(Soap(farm, "DeleteRecord", Call("Orders") + "<Item>" + Item("ID", "2") + "</Item>")));
                Assert.Null(StoredItem(farm, "Orders", 2));
                // MaxCount 0 still deletes both Open items, 1 and 3.
                Assert.Equal("", Error(Soap(farm, "DeleteRecords", Call("Orders") + "<Specs>" + Spec("Status", "Open") + "</Specs><sortAscending>true</sortAscending><MaxCount>0</MaxCount>")));
                // An unknown list must produce a non-empty error rather than a silent success.
                Assert.NotEqual("", Error(Soap(farm, "DeleteRecords", Call("Nowhere") + "<Specs>" + Spec("Status", "Open") + "</Specs><sortAscending>true</sortAscending><MaxCount>0</MaxCount>")));
                // Only the folder item 4 (Title Archive) and O5 remain; BeginsWith "O" keeps O5
                // alone.
                Assert.Equal(new[] { "O5" }, Titles(Soap(farm, "Load", Call("Orders") + "<Specs>" + Spec("Title", "O", "BeginsWith") + "</Specs><sortAscending>true</sortAscending><rowLimit>0</rowLimit>")));
            }
        }

        [Fact]
        public void HandlesAttachmentsAndDocuments()
        {
            using (var farm = new ServedFarm(Customers + Orders + Documents))
            {
                // Item 2 has no attachments in the seed, so this one becomes its first.
                Assert.Equal("", Error(Soap(farm, "AddRecordAttachment", Call("Orders") + "<ID>2</ID><data>" + Convert.ToBase64String(Encoding.UTF8.GetBytes("added")) + "</data><filename>added.txt</filename>")));
                Assert.Equal("added.txt", (string)StoredItem(farm, "Orders", 2).Element("Attachments").Element("Attachment").Attribute("Name"));
                XElement deleted = Soap(farm, "DeleteAttachment", "<sourceUrl>{0}</sourceUrl><sourceList>Orders</sourceList><itemID>1</itemID><filename>note.txt</filename>");
                Assert.Equal("true", (string)deleted.Descendants(XName.Get("Success", Ns)).Single());
                // Deleting the only attachment leaves an empty Attachments element, not a missing
                // one.
                Assert.Empty(StoredItem(farm, "Orders", 1).Elements("Attachments").Elements());

                XElement uploaded = Soap(farm, "UploadInDocumentLibrary", "<siteUrl>{0}</siteUrl><listIdOrName>Documents</listIdOrName><folderName></folderName><fileName>up.txt</fileName>"
                    + "<contents>" + Convert.ToBase64String(Encoding.UTF8.GetBytes("uploaded")) + "</contents><attributes>" + Item("Title", "Uploaded") + "</attributes><overwrite>false</overwrite>");
                Assert.Equal("Uploaded", Value(uploaded, "Title"));
                // The template is named by its path inside the library; the new file lands at the
                // library root because folderName is empty.
                XElement created = Soap(farm, "CreateFile", "<siteUrl>{0}</siteUrl><listIdOrName>Documents</listIdOrName><folderName></folderName><templateURL>Shared Documents/template.txt</templateURL>"
                    + "<fileName>made.txt</fileName><attributes>" + Item("Title", "Made") + "</attributes><overwrite>false</overwrite>");
                Assert.Equal(farm.Url + "Shared Documents/made.txt", (string)created.Descendants(XName.Get("FullPath", Ns)).Single());
                XElement copied = Soap(farm, "CopyFile", "<sourceUrl>{0}</sourceUrl><sourceList>Documents</sourceList><docID>1</docID><targetUrl>{0}</targetUrl><targetList>Documents</targetList>"
                    + "<targetFolder></targetFolder><targetFileName>copy.txt</targetFileName><overwrite>false</overwrite>");
                Assert.Equal("copy.txt", Value(copied, "FileLeafRef"));
                // Single also proves that exactly one item in the whole farm is named copy.txt.
                XElement stored = farm.Farm.Descendants("Item").Single(i => i.Elements("Value").Any(v => v.Value == "copy.txt"));
                Assert.Equal("template", Encoding.UTF8.GetString(Convert.FromBase64String(stored.Element("File").Value)));
            }
        }

        [Fact]
        public void PagesAddAndDeleteAttachmentsAndFiles()
        {
            using (var farm = new ServedFarm(Customers + Orders + Documents))
            {
                // a post without the security digest of a page of the farm changes nothing
                farm.PostForm(ServedFarm.Layouts + "Uploader.aspx", new[] { "FORM_ID", "F1", "SYS_LIST_URL_F1", farm.Url, "SYS_LIST_NAME_F1", "Orders", "SYS_ID_F1", "1",
                    "SYS_ATTACHMENTS_TO_DELETE_F1", "note.txt" });
                // Same as the Uploader post: the controller page, posted without a digest, must
                // not delete the attachment either.
                farm.PostForm(ServedFarm.Layouts + "BELRELIOPowerWebFormsController.aspx", new[] { "__EVENTTARGET", "", "SYS_LIST_URL", farm.Url, "SYS_LIST_NAME", "Orders", "SYS_ID", "1",
                    "SYS_ATTACHMENTS_TO_DELETE", "note.txt" });
                Assert.Equal("note.txt", (string)StoredItem(farm, "Orders", 1).Element("Attachments").Element("Attachment").Attribute("Name"));

                // One digest from the farm is reused for all of the later signed posts.
                string digest = farm.Digest();
                // This single post both deletes note.txt and uploads new.txt, so new.txt alone
                // remains afterwards.
                string uploader = farm.PostForm(ServedFarm.Layouts + "Uploader.aspx", new[] { "__REQUESTDIGEST", digest, "FORM_ID", "F1", "SYS_LIST_URL_F1", farm.Url, "SYS_LIST_NAME_F1", "Orders", "SYS_ID_F1", "1",
                    "SYS_ATTACHMENTS_TO_DELETE_F1", "note.txt" }, "SYS_FILES_F1", "new.txt", "new");
                Assert.Contains("form.OnFileHandlingCompleted();", uploader);
                Assert.Equal(new[] { "new.txt" }, StoredItem(farm, "Orders", 1).Element("Attachments").Elements().Select(a => (string)a.Attribute("Name")).ToArray());
                // VALUE_F1_C1_COUNT 2 announces the indexed pairs 0 and 1. The "_prefix" pair is
                // prepended to the uploaded name, giving "up-doc.txt", and the new item takes ID 2
                // after the template's ID 1.
                string library = farm.PostForm(ServedFarm.Layouts + "Uploader.aspx", new[] { "__REQUESTDIGEST", digest, "FORM_ID", "F1", "CONTROL", "C1", "URL_F1_C1", farm.Url, "LIST_F1_C1", "Documents",
                    "VALUE_F1_C1_COUNT", "2", "FIELDNAME_F1_C1_0", "_prefix", "VALUE_F1_C1_0", "up-", "FIELDNAME_F1_C1_1", "Title", "VALUE_F1_C1_1", "Sent" }, "FILE_ADD_F1_C1", "doc.txt", "doc");
                Assert.Contains("OnUploadCompleted('', '2')", library);
                Assert.Equal("up-doc.txt", Stored(farm, "Documents", 2, "FileLeafRef"));

                // An empty delete list with a posted file only adds the attachment; the next post
                // then removes it by name.
                farm.PostForm(ServedFarm.Layouts + "BELRELIOPowerWebFormsController.aspx", new[] { "__REQUESTDIGEST", digest, "__EVENTTARGET", "", "SYS_LIST_URL", farm.Url, "SYS_LIST_NAME", "Orders", "SYS_ID", "2",
                    "SYS_ATTACHMENTS_TO_DELETE", "" }, "file1", "posted.txt", "posted");
                Assert.Equal("posted.txt", (string)StoredItem(farm, "Orders", 2).Element("Attachments").Element("Attachment").Attribute("Name"));
                farm.PostForm(ServedFarm.Layouts + "BELRELIOPowerWebFormsController.aspx", new[] { "__REQUESTDIGEST", digest, "__EVENTTARGET", "", "SYS_LIST_URL", farm.Url, "SYS_LIST_NAME", "Orders", "SYS_ID", "2",
                    "SYS_ATTACHMENTS_TO_DELETE", "posted.txt" });
                Assert.Empty(StoredItem(farm, "Orders", 2).Elements("Attachments").Elements());

                // Controller1.aspx writes into a Log folder under the farm's own folder, so the
                // test can check its files directly on disk.
                string log = Path.Combine(farm.Folder, "root", ServedFarm.Layouts, "Log");
                // Each file field's suffix becomes the prefix of the saved name, so key K2 with
                // b.txt is saved as K2_b.txt. These posts carry no digest and still take effect.
                farm.PostForm(ServedFarm.Layouts + "Controller1.aspx", new string[0], "attachments_K2", "b.txt", "bee", "attachments_K3", "c.txt", "sea");
                Assert.Equal("bee", File.ReadAllText(Path.Combine(log, "K2_b.txt")));
                Assert.Equal("sea", File.ReadAllText(Path.Combine(log, "K3_c.txt")));
                // Naming the same files under filenames_ keys removes both of them, which leaves
                // no K* files.
                farm.PostForm(ServedFarm.Layouts + "Controller1.aspx", new[] { "filenames_K2", "b.txt", "filenames_K3", "c.txt" });
                Assert.Empty(Directory.GetFiles(log, "K*"));
            }
        }

        [Fact]
        public void ApprovesChecksOutAndChecksIn()
        {
            using (var farm = new ServedFarm(Customers + Orders + Documents))
            {
                // Approval is expected to record moderation status "0" on the stored item.
                Assert.Equal("", Error(Soap(farm, "SetDocumentApproval", Call("Documents") + "<ListItemID>1</ListItemID><ApproveOrReject>Approve</ApproveOrReject><Comments>fine</Comments>")));
                Assert.Equal("0", Stored(farm, "Documents", 1, "_ModerationStatus"));
                Assert.Equal("", Error(Soap(farm, "CheckoutItem", Call("Documents") + "<ListItemID>1</ListItemID>")));
                // Checkout stamps the File element with a CheckedOutTo attribute, and check-in
                // removes it again.
                Assert.Equal("6", (string)StoredItem(farm, "Documents", 1).Element("File").Attribute("CheckedOutTo"));
                Assert.Equal("", Error(Soap(farm, "CheckinItem", Call("Documents") + "<ListItemID>1</ListItemID><CheckInType>Major</CheckInType><Comments>done</Comments>")));
                Assert.Null(StoredItem(farm, "Documents", 1).Element("File").Attribute("CheckedOutTo"));
                // A second check-in on a file that is no longer checked out must return an error.
                Assert.Contains("not checked out", Error(Soap(farm, "CheckinItem", Call("Documents") + "<ListItemID>1</ListItemID><CheckInType>Major</CheckInType><Comments>again</Comments>")));
            }
        }

        [Fact]
        public void CopiesUpdatesAndDeletesInAnotherFarm()
        {
            // The copy of Customers gets a new list ID. The Replace also renames the Url to
            // Lists/Copies, and an Origin text field is added ahead of City. Its two seeded items
            // make the first copy ID 3.
            string copies = Customers.Replace("11111111-", "55555555-").Replace("Customers", "Copies").Replace("<Field Name='City'", "<Field Name='Origin' Type='Text' /><Field Name='City'");
            using (var farm = new ServedFarm(Customers + Orders + Documents + copies))
            {
                // The target URL is the same farm written without its trailing slash, so the
                // "other farm" calls reach this same farm.
                string other = farm.Url.TrimEnd('/');
                string from = "<sourceUrl>{0}</sourceUrl><sourceList>Orders</sourceList><itemID>1</itemID><targetUrl>" + other + "</targetUrl><targetList>Copies</targetList>";
                XElement copy = Soap(farm, "CopyListItemWithAttachmentsToAnotherFarmSite", from + "<attributes>" + Item("Origin", "O1") + "</attributes><matchingFieldName>Origin</matchingFieldName><matchingFieldValue>O1</matchingFieldValue>");
                Assert.Equal("", Error(copy));
                Assert.Equal("3", Value(copy, "ID"));
                Assert.Equal("note.txt", (string)StoredItem(farm, "Copies", 3).Element("Attachments").Element("Attachment").Attribute("Name"));
                // The copy without attachments takes ID 4 and gets no Attachments element at all.
                XElement plain = Soap(farm, "CopyListItemWithoutAttachmentsToAnotherFarmSite", from + "<attributes>" + Item("Origin", "O1b") + "</attributes>");
                Assert.Equal("4", Value(plain, "ID"));
                Assert.Null(StoredItem(farm, "Copies", 4).Element("Attachments"));

                // The match on Origin O1b selects item 4, the plain copy.
                XElement update = Soap(farm, "UpdateRecordInAnotherFarmSite", from + "<attributes>" + Item("City", "Patras") + "</attributes><matchingFieldName>Origin</matchingFieldName><matchingFieldValue>O1b</matchingFieldValue>");
                Assert.Equal("Patras", Value(update, "City"));
                XElement file = Soap(farm, "CopyFileToAnotherFarmSite", "<sourceUrl>{0}</sourceUrl><sourceList>Documents</sourceList><docID>1</docID><targetUrl>" + other + "</targetUrl><targetList>Documents</targetList>"
                    + "<targetFolder></targetFolder><targetFileName>remote.txt</targetFileName><overwrite>false</overwrite>");
                Assert.Equal("remote.txt", Value(file, "FileLeafRef"));
                // Equals on Origin O1 removes item 3 but leaves item 4, whose Origin is O1b.
                Assert.Equal("", Error(Soap(farm, "DeleteRecordsInAnotherFarm", "<sourceUrl>{0}</sourceUrl><targetUrl>" + other + "</targetUrl><targetList>Copies</targetList><specs>"
                    + Spec("Origin", "O1") + "</specs><sortAscending>true</sortAscending><maxCount>0</maxCount>")));
                Assert.Null(StoredItem(farm, "Copies", 3));
                Assert.NotNull(StoredItem(farm, "Copies", 4));
            }
        }

        [Fact]
        public void ReportsUnknownListsAndItems()
        {
            using (var farm = new ServedFarm(Customers))
            {
                // For an unknown list, both the single-record load and the query must name the
                // list in their error.
                Assert.Contains("Nowhere", Error(Soap(farm, "LoadRecord", Call("Nowhere") + "<ID>1</ID><versionNo>0</versionNo>")));
                Assert.Contains("Nowhere", Error(Soap(farm, "Load", Call("Nowhere") + "<sortAscending>true</sortAscending><rowLimit>0</rowLimit>")));
                // The missing-item message is matched exactly, while the update path is only
                // required to contain its own different wording.
                Assert.Equal("List item (ID:9) was not found", Error(Soap(farm, "LoadRecord", Call("Customers") + "<ID>9</ID><versionNo>0</versionNo>")));
                Assert.Contains("Item does not exist", Error(Soap(farm, "UpdateRecord", Call("Customers") + "<Item>" + Item("ID", "9", "City", "Rome") + "</Item>")));
            }
        }
    }
}
