/*
 * Exercises the served server over HTTP through ServedFarm. PeopleFarm is a class fixture: xUnit
 * builds one served farm for all of ServedPeopleTests, with user profiles, a term store and
 * business data added to the farm root. Changes that a test makes to it, such as a created term,
 * stored credentials or group membership, stay visible to the other tests in that class.
 * ServedSqlTests instead builds its own farm with a Queries list and a web.config in which the
 * PWF_Disable settings are switched on. It also calls a non-public parameter type through
 * reflection to check value conversion. The small helpers read answers by element name and
 * namespace, because the services answer in two namespaces.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using Xunit;

namespace BELRELIO.PowerWebForms.Tests
{
    /// <summary>One served farm holding the users, groups, profiles, term store and BDC entity that the people tests read.</summary>
    public sealed class PeopleFarm : IDisposable
    {
        /// <summary>
        /// Written into the farm's TermSet and reused by CreateTerm, so that test can address the
        /// set by its ID while the listing tests address it by name.
        /// </summary>
        public const string TermSetId = "5f1e0c9a-7d2b-4c3e-9a8f-1b2c3d4e5f60";
        /// <summary>
        /// No lists are passed. The edit appends three top-level elements to the farm root: user
        /// profiles, a term store with a nested term, and a business data entity with two rows.
        /// </summary>
        public readonly ServedFarm Farm = new ServedFarm("", farm => farm.Add(
            XElement.Parse(@"<UserProfiles>
  <UserProfile AccountName='CONTOSO\alice'><Value Name='PreferredName'>Alice Smith</Value><Value Name='Department'>Sales</Value></UserProfile>
  <UserProfile AccountName='CONTOSO\bob'><Value Name='PreferredName'>Bob Jones</Value><Value Name='Department'>IT</Value></UserProfile></UserProfiles>"),
            XElement.Parse(@"<TermStores><TermStore Id='0a1b2c3d-4e5f-4a6b-8c7d-9e0f1a2b3c4d' Name='Managed Metadata Service'>
  <TermSet Id='" + TermSetId + @"' Name='Regions'><Term Id='6a1e0c9a-7d2b-4c3e-9a8f-1b2c3d4e5f61' Name='Europe'><Term Id='7a1e0c9a-7d2b-4c3e-9a8f-1b2c3d4e5f62' Name='Greece' /></Term></TermSet>
</TermStore></TermStores>"),
            XElement.Parse(@"<BusinessData><LobSystem Name='Crm'><Entity Namespace='Crm.Model' Name='Customer'>
  <Field Name='CustomerId' Type='System.Int32' Identifier='true' /><Field Name='CompanyName' Type='System.String' />
  <Row><Value Name='CustomerId'>1</Value><Value Name='CompanyName'>Acme</Value></Row><Row><Value Name='CustomerId'>2</Value><Value Name='CompanyName'>Globex</Value></Row>
</Entity></LobSystem></BusinessData>")));

        /// <summary>
        /// Stops the shared server once, after every test of the class has run.
        /// </summary>
        public void Dispose() { Farm.Dispose(); }
    }

    /// <summary>People and groups, profiles, terms, external data, e-mail, stored credentials and external SOAP calls over HTTP.</summary>
    public class ServedPeopleTests : IClassFixture<PeopleFarm>
    {
        /// <summary>
        /// Namespace of the data services' answers.
        /// </summary>
        private const string Ns = "http://forms-services.example/";
        /// <summary>
        /// Namespace of the Users.asmx and Utilities.asmx services.
        /// </summary>
        private const string UsersNs = "http://webforms.example/";
        private readonly ServedFarm farm;

        public ServedPeopleTests(PeopleFarm people) { farm = people.Farm; }

        /// <summary>
        /// Gathers the text of every descendant with that name in the namespace, in document order.
        /// The default namespace is the users namespace.
        /// </summary>
        private static string[] Texts(XElement answer, string name, string ns = UsersNs)
        {
            return answer.Descendants(XName.Get(name, ns)).Select(e => e.Value).ToArray();
        }

        private static string Value(XElement item, string name)
        {
            // Looks two levels down, at the ListItemValue children of the item's children, and
            // returns the first one whose Name matches. It returns null when none matches.
            return item.Elements().Elements(XName.Get("ListItemValue", Ns)).Where(v => (string)v.Attribute("Name") == name).Select(v => v.Value).FirstOrDefault();
        }

        private static XElement[] Items(XElement answer)
        {
            return answer.Descendants(XName.Get("ListItem", Ns)).ToArray();
        }

        /// <summary>
        /// Most Users.asmx methods take the site url as their first parameter, so it is added in
        /// front of the method's own parameters.
        /// </summary>
        private XElement Users(string method, string parameters)
        {
            return farm.Soap("Users.asmx", UsersNs, method, "<url>" + farm.Url + "</url>" + parameters);
        }

        [Fact]
        public void UsersMethodsSearchReadAndChangeGroups()
        {
            // LoadPeopleAndGroups takes listUrl instead of url, so it is called directly rather
            // than through Users.
            XElement people = farm.Soap("Users.asmx", UsersNs, "LoadPeopleAndGroups", "<listUrl>" + farm.Url + "</listUrl><nameFilter /><PeopleOnly>true</PeopleOnly><groupName>Team Site Members</groupName><AD>false</AD>");
            Assert.Equal(new[] { "Alice Smith", "Bob Jones" }, Texts(people, "Name"));
            XElement search = farm.Soap("Users.asmx", UsersNs, "LoadPeopleAndGroups", "<listUrl>" + farm.Url + "</listUrl><nameFilter>alice</nameFilter><PeopleOnly>true</PeopleOnly><groupName /><AD>true</AD>");
            // With a name filter, only the one matching login comes back.
            Assert.Equal(new[] { "CONTOSO\\alice" }, Texts(search, "LoginName"));

            XElement current = Users("GetCurrentUser", "");
            Assert.Equal("CONTOSO\\administrator", (string)current.Descendants(XName.Get("User", UsersNs)).Single().Attribute("LoginName"));
            Assert.Equal("Team Site Owners", (string)current.Descendants(XName.Get("Group", UsersNs)).Single().Attribute("Name"));
            Assert.Equal("Bob Jones", (string)Users("LoadUser", "<ID>8</ID><UserName />").Descendants(XName.Get("User", UsersNs)).Single().Attribute("FullName"));
            Assert.Equal(new[] { "Team Site Owners", "Team Site Members", "Team Site Visitors" }, Texts(Users("GetGroupsOfSite", ""), "Name"));

            // A successful add answers either no ErrorMessage or an empty one; ?? "" treats both
            // alike.
            Assert.Equal("", Texts(Users("AddUserToGroup", "<groupName>Team Site Visitors</groupName><username>CONTOSO\\alice</username>"), "ErrorMessage").SingleOrDefault() ?? "");
            // The added login shows up in the group as user ID 7.
            Assert.Equal(new[] { "7" }, Users("GetUsersOfGroup", "<groupName>Team Site Visitors</groupName>").Descendants(XName.Get("User", UsersNs)).Select(u => (string)u.Attribute("ID")));
            // Removing the user again leaves the visitors group as the seed has it, for the other
            // tests that share the fixture.
            Users("DeleteUserFromGroup", "<groupName>Team Site Visitors</groupName><username>CONTOSO\\alice</username>");
            Assert.Empty(Users("GetUsersOfGroup", "<groupName>Team Site Visitors</groupName>").Descendants(XName.Get("User", UsersNs)));
        }

        [Fact]
        public void UnknownUserOrGroupAnswersAnError()
        {
            // IDs and group names that are not in the seed answer an ErrorMessage instead of a
            // SOAP fault.
            Assert.Equal(new[] { "User cannot be found." }, Texts(Users("LoadUser", "<ID>99</ID><UserName />"), "ErrorMessage"));
            Assert.Equal(new[] { "Group cannot be found." }, Texts(Users("GetUsersOfGroup", "<groupName>Nobody</groupName>"), "ErrorMessage"));
        }

        [Fact]
        public void UserProfilesAreSearchedAndLoaded()
        {
            // Filters on Department equal to IT. AccountName is returned both without FieldNames
            // and when FieldNames asks only for it.
            XElement all = farm.Soap("PWFDataServices.asmx", Ns, "LoadUserProfiles", "<SiteUrl>" + farm.Url + "</SiteUrl><Specs><SearchSpec><FieldName>Department</FieldName><FieldValue>IT</FieldValue><Operator>Equals</Operator></SearchSpec></Specs>");
            Assert.Equal(new[] { "CONTOSO\\bob" }, Items(all).Select(i => Value(i, "AccountName")));
            XElement named = farm.Soap("PWFDataServices.asmx", Ns, "LoadUserProfiles", "<SiteUrl>" + farm.Url + "</SiteUrl><Specs><SearchSpec><FieldName>Department</FieldName><FieldValue>IT</FieldValue><Operator>Equals</Operator></SearchSpec></Specs><FieldNames><string>AccountName</string></FieldNames>");
            Assert.Equal(new[] { "CONTOSO\\bob" }, Items(named).Select(i => Value(i, "AccountName")));
            // AccountName is empty, so the profile is looked up by user ID 7 instead.
            XElement one = farm.Soap("PWFDataServices.asmx", Ns, "LoadUserProfile", "<SiteUrl>" + farm.Url + "</SiteUrl><AccountName /><UserID>7</UserID>");
            Assert.Equal("Sales", Value(Items(one).Single(), "Department"));
        }

        [Fact]
        public void TermsAreListedSearchedAndCreated()
        {
            XElement set = farm.Soap("PWFDataServices.asmx", Ns, "GetTermsByTermSet", "<siteUrl>" + farm.Url + "</siteUrl><termStoreName>Managed Metadata Service</termStoreName><termSetIdOrName>Regions</termSetIdOrName><anchorId /><termString /><maxTerms>0</maxTerms><exactMatch>false</exactMatch><onlyTermsAvailableForTagging>false</onlyTermsAvailableForTagging>");
            // Path joins the names of a term and its ancestors with semicolons, so the nested term
            // reads as the parent's name, a semicolon, then its own name.
            Assert.Equal(new[] { "Europe", "Europe;Greece" }, Items(set).Select(i => Value(i, "Path")));
            Assert.Equal(new[] { "1", "1" }, Items(set).Select(i => Value(i, "TermAvailableForTagging")));

            // Creates the term by term set ID. Because the fixture is shared, the new term stays
            // in the farm for the rest of the class.
            XElement created = farm.Soap("PWFDataServices.asmx", Ns, "CreateTerm", "<siteUrl>" + farm.Url + "</siteUrl><termStoreName>Managed Metadata Service</termStoreName><termSetIdOrName>" + PeopleFarm.TermSetId + "</termSetIdOrName><termName>Asia</termName><IsAvailableForTagging>true</IsAvailableForTagging>");
            Assert.Equal(new[] { "true" }, Texts(created, "Success", Ns));
            // A partial match on "As" over all term sets finds the new term and reports the name
            // of its set.
            XElement found = farm.Soap("PWFDataServices.asmx", Ns, "GetAllTerms", "<siteUrl>" + farm.Url + "</siteUrl><termStoreName>Managed Metadata Service</termStoreName><termString>As</termString><maxTerms>10</maxTerms><exactMatch>false</exactMatch><onlyTermsAvailableForTagging>true</onlyTermsAvailableForTagging>");
            Assert.Equal(new[] { "Regions" }, Items(found).Select(i => Value(i, "TermSetName")));
        }

        [Fact]
        public void UnknownTermSetFindsNothing()
        {
            // An unknown term set yields an empty response element rather than an error, while
            // CreateTerm on it answers an ErrorMessage.
            XElement set = farm.Soap("PWFDataServices.asmx", Ns, "GetTermsByTermSet", "<siteUrl>" + farm.Url + "</siteUrl><termStoreName>Managed Metadata Service</termStoreName><termSetIdOrName>Planets</termSetIdOrName><anchorId /><termString /><maxTerms>0</maxTerms><exactMatch>false</exactMatch><onlyTermsAvailableForTagging>false</onlyTermsAvailableForTagging>");
            Assert.Empty(set.Elements());
            XElement created = farm.Soap("PWFDataServices.asmx", Ns, "CreateTerm", "<siteUrl>" + farm.Url + "</siteUrl><termStoreName>Managed Metadata Service</termStoreName><termSetIdOrName>Planets</termSetIdOrName><termName>Mars</termName><IsAvailableForTagging>true</IsAvailableForTagging>");
            Assert.Equal(new[] { "Could not find term set Planets" }, Texts(created, "ErrorMessage", Ns));
        }

        [Fact]
        public void BdcDataListsTheEntityRows()
        {
            // The business data call takes no site URL, only the application, the entity and its
            // namespace.
            XElement data = farm.Soap("PWFDataServices.asmx", Ns, "GetBDCData", "<BDCApplication>Crm</BDCApplication><BDCEntity>Customer</BDCEntity><EntityNamespace>Crm.Model</EntityNamespace>");
            Assert.Equal(new[] { "Acme", "Globex" }, Items(data).Select(i => Value(i, "CompanyName")));
            // Each row gets a BdcIdentity value beside its own fields.
            Assert.NotEmpty(Value(Items(data)[1], "BdcIdentity"));
        }

        [Fact]
        public void MailsReachThePickupFolder()
        {
            // The random tag picks out this run's messages from any other files in the pickup
            // folder.
            string tag = Guid.NewGuid().ToString("N");
            string subject = "<subject>Hello " + tag + "</subject><body>Body</body>";
            string[] results =
            {
                farm.Soap("Utilities.asmx", UsersNs, "SendEmail", "<url>" + farm.Url + "</url><to>carol@contoso.example</to>" + subject).Value,
                farm.Soap("Utilities.asmx", UsersNs, "SendEmailToUser", "<url>" + farm.Url + "</url><UserID>7</UserID>" + subject).Value,
                farm.Soap("Utilities.asmx", UsersNs, "SendEmailToGroup", "<url>" + farm.Url + "</url><GroupName>Team Site Members</GroupName>" + subject).Value,
            };
            Assert.All(results, r => Assert.Equal("true", r));
            // The served server writes each message as a file under the farm's mail folder. The
            // three sends give three files, and the group mail names both members.
            string[] mails = Directory.GetFiles(Path.Combine(farm.Folder, "mail")).Select(File.ReadAllText).Where(m => m.Contains(tag)).ToArray();
            Assert.Equal(3, mails.Length);
            Assert.Contains(mails, m => m.Contains("alice@contoso.example") && m.Contains("bob@contoso.example"));
        }

        [Fact]
        public void StoredCredentialsAreListedByName()
        {
            XElement stored = farm.Soap("PWFDataServices.asmx", Ns, "StoreCredentials", "<url>" + farm.Url + "</url><name>Crm</name><username>svc</username><password>secret</password><domain>CONTOSO</domain>");
            Assert.Equal(new[] { "true" }, Texts(stored, "Success", Ns));
            // the property bag keeps its keys in lower case, as SharePoint's does
            Assert.Contains("crm", Texts(farm.Soap("PWFDataServices.asmx", Ns, "GetStoredCredentials", "<url>" + farm.Url + "</url>"), "string", Ns));
            // Reads the farm file back as the server saved it and checks that the password text
            // does not appear in it.
            Assert.DoesNotContain("secret", farm.Farm.ToString());
        }

        /// <summary>
        /// Builds a query that makes GetWebServiceData call the server's own Users.asmx. The url
        /// parameter is always included, and the SOAPAction header has the same form
        /// ServedFarm.Soap uses. The XPath selects User elements by local name only, whatever their
        /// namespace.
        /// </summary>
        private string Call(string method, string credentials, string parameters)
        {
            return "<query><StoredCredentials>" + credentials + "</StoredCredentials><ContextUrl>" + farm.Url + "</ContextUrl><Url>" + farm.Url + ServedFarm.Layouts + "Users.asmx</Url>"
                + "<MethodName>" + method + "</MethodName><XmlNs>" + UsersNs + "</XmlNs><XPathQuery>//*[local-name()='User']</XPathQuery>"
                + "<Parameters><ListItemValue Name='url'>" + farm.Url + "</ListItemValue>" + parameters + "</Parameters>"
                + "<Headers><ListItemValue Name='SOAPAction'>\"" + UsersNs + method + "\"</ListItemValue></Headers></query>";
        }

        [Fact]
        public void WebServiceDataComesFromASoapServiceOfTheServer()
        {
            // Stores credentials under the name "Self" so the query below can name them.
            farm.Soap("PWFDataServices.asmx", Ns, "StoreCredentials", "<url>" + farm.Url + "</url><name>Self</name><username>svc</username><password>secret</password><domain />");
            XElement rows = farm.Soap("PWFDataServices.asmx", Ns, "GetWebServiceData", Call("GetUsersOfGroup", "Self", "<ListItemValue Name='groupName'>Team Site Members</ListItemValue>"));
            Assert.Equal(new[] { "CONTOSO\\alice", "CONTOSO\\bob" }, Items(rows).Select(i => Value(i, "LoginName")));
            // In the JSON form, the attributes of the selected element become keys prefixed with
            // "@".
            XElement json = farm.Soap("PWFDataServices.asmx", Ns, "GetWebServiceDataInJSON", Call("LoadUser", "", "<ListItemValue Name='ID'>8</ListItemValue>"));
            Assert.Contains("\"@FullName\":\"Bob Jones\"", Texts(json, "Result", Ns).Single());
        }

        [Fact]
        public void MissingStoredCredentialsFallBackToTheDefault()
        {
            // A credential name that was never stored still gets an answer, from the default
            // credentials.
            XElement rows = farm.Soap("PWFDataServices.asmx", Ns, "GetWebServiceData", Call("LoadUser", "NeverStored", "<ListItemValue Name='ID'>7</ListItemValue>"));
            Assert.Equal(new[] { "Alice Smith" }, Items(rows).Select(i => Value(i, "FullName")));
        }

        [Fact]
        public void AServiceFaultComesBackAsTheError()
        {
            // An unknown method makes the called service fail. The answer has no items, and its
            // error text includes the HTTP status 500.
            XElement rows = farm.Soap("PWFDataServices.asmx", Ns, "GetWebServiceData", Call("NoSuchMethod", "", ""));
            Assert.Empty(Items(rows));
            Assert.Contains("500", Texts(rows, "ErrorMessage", Ns).Single());
        }
    }

    /// <summary>The SQL services over HTTP, with deletes and elevated queries switched off in web.config.</summary>
    public class ServedSqlTests
    {
        private const string Ns = "http://powerforms.example/";
        /// <summary>
        /// Three queries stored as escaped XML in a Note field: a parameterised SELECT, a DELETE
        /// and an Elevated SELECT.
        /// </summary>
        private const string Queries = @"<List Id='{22222222-3333-4444-5555-666666666666}' Title='Queries' Url='Lists/Queries'>
  <Fields><Field Name='QueryXML' DisplayName='QueryXML' Type='Note' /></Fields>
  <Items>
    <Item ID='1'><Value Field='Title'>Orders</Value><Value Field='QueryXML'>&lt;Query Type='sql'&gt;&lt;ConnectionString&gt;Provider=SQLOLEDB;Data Source=db&lt;/ConnectionString&gt;&lt;SQL&gt;SELECT * FROM Orders WHERE City = ?&lt;/SQL&gt;&lt;Parameters&gt;&lt;Parameter Name='City' Type='Text' /&gt;&lt;/Parameters&gt;&lt;/Query&gt;</Value></Item>
    <Item ID='2'><Value Field='Title'>Purge</Value><Value Field='QueryXML'>&lt;Query&gt;&lt;ConnectionString&gt;Provider=SQLOLEDB;Data Source=db&lt;/ConnectionString&gt;&lt;SQL&gt;delete FROM Orders&lt;/SQL&gt;&lt;/Query&gt;</Value></Item>
    <Item ID='3'><Value Field='Title'>Totals</Value><Value Field='QueryXML'>&lt;Query Elevated='true'&gt;&lt;ConnectionString&gt;Provider=SQLOLEDB;Data Source=db&lt;/ConnectionString&gt;&lt;SQL&gt;SELECT * FROM Orders&lt;/SQL&gt;&lt;/Query&gt;</Value></Item>
  </Items></List>";

        /// <summary>
        /// Single throws unless the answer holds exactly one ErrorMessage.
        /// </summary>
        private static string Error(XElement answer)
        {
            return answer.Descendants(XName.Get("ErrorMessage", Ns)).Single().Value;
        }

        [Fact]
        public void QueriesRunUpToTheConnectionOrAreRefused()
        {
            // Passing a web.config edit gives this farm its own server source. Every appSettings
            // entry whose key starts with PWF_Disable is set to "1".
            using (var farm = new ServedFarm(Queries, null, config =>
            {
                foreach (XElement setting in config.Element("appSettings").Elements("add").Where(a => ((string)a.Attribute("key")).StartsWith("PWF_Disable")))
                    setting.SetAttributeValue("value", "1");
            }))
            {
                // The list is named both by its site URL and by its title.
                string list = "<queryListUrl>" + farm.Url + "</queryListUrl><queryListIdOrName>Queries</queryListIdOrName>";
                Assert.Equal("Usage of DELETE SQL scripts is disabled in this Web Application.",
                    Error(farm.Soap("SQLServices.asmx", Ns, "LoadQuery", list + "<queryName>Purge</queryName><parameters />")));
                Assert.Equal("Elevated execution of SQL Queries is disabled in this Web Application.",
                    Error(farm.Soap("SQLServices.asmx", Ns, "LoadAggregatedQuery", list + "<queryName>Totals</queryName><parameters /><GroupByFields><string>City</string></GroupByFields><SummaryFields><string>Amount</string></SummaryFields>")));
                // System.Data.OleDb is not implemented in Mono: the query is read and prepared, the connection fails
                // (last: Mono's OleDbConnection also throws from its finalizer, which ends a server run without legacyUnhandledExceptionPolicy)
                Assert.Equal("OleDb is not implemented.", Error(farm.Soap("SQLServices.asmx", Ns, "LoadQueryByName", list + "<queryName>Orders</queryName>")));
            }
        }

        [Fact]
        public void ParameterValuesAreConvertedByTheirType()
        {
            // The nested SqlParameter type is not public, so reflection creates one, sets its Type
            // field and invokes ConvertValue on it.
            Type parameterType = typeof(SQLServices).GetNestedType("SqlParameter", BindingFlags.NonPublic);
            Func<string, string, object> convert = (type, value) =>
            {
                object parameter = Activator.CreateInstance(parameterType);
                parameterType.GetField("Type").SetValue(parameter, type);
                return parameterType.GetMethod("ConvertValue").Invoke(parameter, new object[] { value });
            };
            // The test expects a Number with a group separator to become a decimal, text that
            // cannot be parsed to become DBNull, and Text to come back unchanged, apostrophe
            // included.
            Assert.Equal(1234.5m, convert("Number", "1,234.5"));
            Assert.Equal(new DateTime(2024, 3, 1), convert("DateTime", "3/1/2024"));
            Assert.Equal(DBNull.Value, convert("Number", "many"));
            Assert.Equal("O'Hara", convert("Text", "O'Hara"));
        }
    }
}
