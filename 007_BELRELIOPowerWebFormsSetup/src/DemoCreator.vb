' Builds a demo subsite under an existing SharePoint site collection, fills it with eight linked
' lists of sample data, and attaches form customizations to those lists. CreateDemo drives the
' whole run in order: it rejects a taken URL, creates and opens the new web, and adds a top-bar
' link. It then creates each list with its fields and rows through the field and item helpers, and
' finally calls Register and AddCustomizations. Lookup values in the sample rows are plain item
' IDs, so lists and rows must be created in the order shown. The SiteUrl, ExtractFolderPath and
' CI_IS fields are shared across methods, and the steps report through the Progress event.
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports System.IO

Public Class DemoCreator
    ''' <summary>
    ''' Raised for each step and for caught errors, and every message starts with the parent site
    ''' URL held in SiteUrl. It is the only place AddCustomizations reports its failures, because
    ''' that method swallows its exceptions.
    ''' </summary>
    Public Event Progress(ByVal msg As String)

    ''' <summary>
    ''' A fixed en-US culture makes the case-insensitive URL comparisons lower-case both sides the
    ''' same way, whatever the machine's current culture is.
    ''' </summary>
    Private CI_IS As New System.Globalization.CultureInfo("en-US")
    ''' <summary>
    ''' Folder holding the CST.&lt;list&gt;.Item.txt template files. CreateDemo sets it and
    ''' AddCustomizations reads it later, so it must be set before that call.
    ''' </summary>
    Private ExtractFolderPath As String

    ''' <summary>
    ''' Parent site URL, used as the prefix of every Progress message.
    ''' </summary>
    Private SiteUrl As String

    ''' <summary>
    ''' newSiteUrl is the subsite name relative to parentSiteUrl, not a full URL. It is joined to
    ''' the parent with "/" for the duplicate check and passed unchanged to AllWebs.Add and OpenWeb.
    ''' The method throws when a web with that full URL already exists. Any other SharePoint failure
    ''' while creating lists or rows reaches the caller, and whatever was already created stays in
    ''' place.
    ''' </summary>
    Public Sub CreateDemo(ByVal parentSiteUrl As String, ByVal newSiteTitle As String, ByVal newSiteUrl As String, ByVal folderPathToExtract As String)
        SiteUrl = parentSiteUrl
        Using parentSite As New SPSite(parentSiteUrl)
            ' Opens and immediately disposes the web at the parent URL, so an unusable URL fails
            ' here before anything is created.
            parentSite.OpenWeb().Dispose()
            ' Example: a parent URL ending in "/sites/sales" with newSiteUrl "demo" gives a full
            ' URL ending in "/sites/sales/demo". That full URL is what gets compared against each
            ' web's Url below.
            Dim newSiteFullUrl As String = parentSiteUrl & "/" & newSiteUrl
            ExtractFolderPath = folderPathToExtract

            Dim found As Boolean = False
            ' Walks every web in the collection and compares full URLs case-insensitively. Each
            ' SPWeb handed out by AllWebs is disposed inside the loop, and the loop does not stop
            ' at a match, so every one of them is disposed.
            For Each w As SPWeb In parentSite.AllWebs
                If w.Url.ToLower(CI_IS) = newSiteFullUrl.ToLower(CI_IS) Then
                    found = True
                    RaiseEvent Progress(SiteUrl & " : Site " & newSiteFullUrl & "Found")
                End If
                w.Dispose()
            Next
            ' A match aborts before anything is written. Past this point found is always False, so
            ' the branch below always runs.
            If found Then
                Throw New Exception("A Site with the same name already exists")
            End If


            '-- Web
            Dim newWeb As SPWeb = Nothing

            If Not found Then
                RaiseEvent Progress(SiteUrl & " : Adding site")

                ' Creates the web with locale 1033 (US English) and the "STS#1" template. The
                ' first False keeps permissions inherited from the parent, and the second False
                ' means an existing folder is not converted. The returned SPWeb is disposed at
                ' once, and the web is reopened by its relative URL on the next step.
                parentSite.AllWebs.Add( _
                                        newSiteUrl, _
                                        newSiteTitle, _
                                        "BELRELIO PowerForms HTML Demo Site", _
                                        1033, _
                                        "STS#1", _
                                        False, _
                                        False).Dispose()


                ' newWeb is used for every list and row below, and it is disposed only near the
                ' end of CreateDemo.
                newWeb = parentSite.OpenWeb(newSiteUrl)

                '-- Add to top link bar

                If Not newWeb.IsRootWeb AndAlso Not newWeb.ParentWeb.Navigation.UseShared Then
                    ' Reached only when the new web is not a root web and its parent keeps its own
                    ' top bar rather than shared navigation. An existing node with the same
                    ' server-relative URL is reused, so no duplicate link is added.
                    Dim topNav As Microsoft.SharePoint.Navigation.SPNavigationNodeCollection = newWeb.ParentWeb.Navigation.TopNavigationBar
                    '-- Add if not exist
                    Dim topNavNode As Microsoft.SharePoint.Navigation.SPNavigationNode = (From n As Microsoft.SharePoint.Navigation.SPNavigationNode In topNav Where n.Url.Equals(newWeb.ServerRelativeUrl)).FirstOrDefault
                    If (topNavNode Is Nothing) Then
                        RaiseEvent Progress(SiteUrl & " : Adding Subsite to Top Link Bar...")

                        topNavNode = New Microsoft.SharePoint.Navigation.SPNavigationNode(newWeb.Title, newWeb.ServerRelativeUrl)
                        ' AddAsLast returns the node as stored in the collection, and that node
                        ' replaces the local one.
                        topNavNode = topNav.AddAsLast(topNavNode)
                    End If
                End If
            End If

            '-- Data


            Dim ssData As New List(Of FieldValue)

            '--> Countries
            Dim listCountries As SPList = AddList(newWeb, "Countries", "Countries List")
            ' Countries receive IDs 1 to 9 in this order (France 1, Greece 6, USA 9). The Country
            ' values in the Cities and Customers rows below refer to these IDs.
            AddItemArray(listCountries, "Title", "France")
            AddItemArray(listCountries, "Title", "United Kingdom")
            AddItemArray(listCountries, "Title", "Germany")
            AddItemArray(listCountries, "Title", "Spain")
            AddItemArray(listCountries, "Title", "Italy")
            AddItemArray(listCountries, "Title", "Greece")
            AddItemArray(listCountries, "Title", "Australia")
            AddItemArray(listCountries, "Title", "Belgium")
            AddItemArray(listCountries, "Title", "USA")

            '--> Cities
            Dim listCities As SPList = AddList(newWeb, "Cities", "Cities List")
            ' This lookup is required, so every city row must carry a Country. "1" is France and
            ' "9" is USA; Belgium (8) gets no cities.
            AddLookupField(listCities, "Country", "Country", listCountries, "Title", True)
            ' Cities receive IDs in insertion order, and the Customers rows rely on them: Paris is
            ' 1, Madrid 8, Athens 14 and New York 18.
            AddItemArray(listCities, "Title", "Paris", "Country", "1")
            AddItemArray(listCities, "Title", "Lyon", "Country", "1")
            AddItemArray(listCities, "Title", "London", "Country", "2")
            AddItemArray(listCities, "Title", "Liverpool", "Country", "2")
            AddItemArray(listCities, "Title", "Bristol", "Country", "2")
            AddItemArray(listCities, "Title", "Berlin", "Country", "3")
            AddItemArray(listCities, "Title", "Munchen", "Country", "3")
            AddItemArray(listCities, "Title", "Madrid", "Country", "4")
            AddItemArray(listCities, "Title", "Valencia", "Country", "4")
            AddItemArray(listCities, "Title", "Barcelona", "Country", "4")
            AddItemArray(listCities, "Title", "Rome", "Country", "5")
            AddItemArray(listCities, "Title", "Milano", "Country", "5")
            AddItemArray(listCities, "Title", "Napoli", "Country", "5")
            AddItemArray(listCities, "Title", "Athens", "Country", "6")
            AddItemArray(listCities, "Title", "Thessaloniki", "Country", "6")
            AddItemArray(listCities, "Title", "Sydney", "Country", "7")
            AddItemArray(listCities, "Title", "New York", "Country", "9")
            AddItemArray(listCities, "Title", "Washington", "Country", "9")
            AddItemArray(listCities, "Title", "Miami", "Country", "9")
            AddItemArray(listCities, "Title", "Los Angeles", "Country", "9")
            AddItemArray(listCities, "Title", "Las Vegas", "Country", "9")

            '--> Customers
            Dim listCustomers As SPList = AddList(newWeb, "Customers", "Customers List")
            ' The choices are added after the field exists, inside AddChoiceField, and an empty
            ' default is passed.
            AddChoiceField(listCustomers, "Industry", "Industry", False, _
                            New String() {"Finance", "Public Sector", "Constructions", "Computer Software", "Computer Hardware"}, "")
            ' Unlike the Cities lookup, these two lookups are optional. Nothing ties a customer's
            ' City to its Country, so the rows below keep them consistent by hand.
            AddLookupField(listCustomers, "Country", "Country", listCountries, "Title")
            AddLookupField(listCustomers, "City", "City", listCities, "Title")
            AddTextField(listCustomers, "Address", "Address", False, "")
            AddTextField(listCustomers, "Phone", "Phone", False, "")
            AddTextField(listCustomers, "FAX", "FAX", False, "")
            AddTextField(listCustomers, "Email", "Email", False, "")
            AddNumberField(listCustomers, "Balance", "Balance", False, 0)
            AddNumberField(listCustomers, "Rate", "Rate", False, 0)

            ' Country "6" is Greece and City "14" is Athens. Balance and Rate are passed as
            ' integers into number fields.
            AddItemArray(listCustomers, _
                "Title", "BELRELIO Components", _
                "Industry", "Computer Software", _
                "Country", "6", _
                "City", "14", _
                "Address", "10 Example st. Athens", _
                "Phone", "2100000100", _
                "FAX", "2100000103", _
                "Email", "info@demo-company.example", _
                "Balance", 3400, _
                "Rate", 7)

            ' Country "9" is USA and City "18" is New York. The negative Balance is accepted
            ' because AddNumberField sets no minimum.
            AddItemArray(listCustomers, _
            "Title", "RCMPR S.A.", _
            "Industry", "Finance", _
            "Country", "9", _
            "City", "18", _
            "Address", "144 Ank st.", _
            "Phone", "3403298323", _
            "FAX", "1092837834", _
            "Email", "test@rcmpr.example", _
            "Balance", -4500, _
            "Rate", 1)

            ' Country "4" is Spain and City "8" is Madrid, the first Spanish city inserted.
            AddItemArray(listCustomers, _
            "Title", "WebMasters inc", _
            "Industry", "Finance", _
            "Country", "4", _
            "City", "8", _
            "Address", "22 Post ave.", _
            "Phone", "9892348237", _
            "FAX", "2330128743", _
            "Email", "contact@webmasters.example", _
            "Balance", 3400, _
            "Rate", 3)

            '--> Contacts
            Dim listContacts As SPList = AddList(newWeb, "Contacts", "Contacts List")
            ' Internal names such as LastName carry no space, while the column is shown as "Last
            ' Name".
            AddTextField(listContacts, "LastName", "Last Name", False, "")
            AddTextField(listContacts, "FirstName", "First Name", False, "")
            ' Customer values are Customers item IDs: 1 is the first customer row above, 2 is
            ' RCMPR S.A. and 3 is WebMasters inc.
            AddLookupField(listContacts, "Customer", "Customer", listCustomers, "Title", True)
            AddTextField(listContacts, "Email", "Email", False, "")
            AddTextField(listContacts, "Phone", "Phone", False, "")

            AddItemArray(listContacts, _
                "Title", "Tom Parker", _
                "LastName", "Parker", _
                "FirstName", "Tom", _
                "Customer", "1", _
                "Email", "tom@cds.example", _
                "Phone", "6726354322")

            AddItemArray(listContacts, _
                "Title", "Alex Colins", _
                "LastName", "Colins", _
                "FirstName", "Alex", _
                "Customer", "1", _
                "Email", "alex.colins@portco.example", _
                "Phone", "9898273366")

            AddItemArray(listContacts, _
                "Title", "Daniel Garcia", _
                "LastName", "Garcia", _
                "FirstName", "Daniel", _
                "Customer", "2", _
                "Email", "dg@dginc.example", _
                "Phone", "2112998877")

            AddItemArray(listContacts, _
            "Title", "Tim Brown", _
            "LastName", "Brown", _
            "FirstName", "Tim", _
            "Customer", "2", _
            "Email", "TimBrown@brtm.example", _
            "Phone", "1203938883")

            AddItemArray(listContacts, _
            "Title", "Josh Cooper", _
            "LastName", "Cooper", _
            "FirstName", "Josh", _
            "Customer", "3", _
            "Email", "cooper@cooper.example", _
            "Phone", "3103330090")

            '--> Product Categories
            Dim listProductCategories As SPList = AddList(newWeb, "Product Categories", "Product Categories List")
            ' This lookup points back into the same list. The five top-level categories are
            ' therefore added first (IDs 1–5, with no Parent), so the children added after them
            ' can name an existing ID.
            AddLookupField(listProductCategories, "Parent", "Parent", listProductCategories, "Title")

            AddItemArray(listProductCategories, "Title", "Electronics and Computers")
            AddItemArray(listProductCategories, "Title", "Books and Magazines")
            AddItemArray(listProductCategories, "Title", "Sports and Outdoors")
            AddItemArray(listProductCategories, "Title", "Automotive and Industrial")
            AddItemArray(listProductCategories, "Title", "Home and Tools")

            ' These are children of ID 1: TV and Video becomes 6, Cell Phones 7, Software 8 and
            ' Computer Hardware 9. The Products rows use these IDs.
            AddItemArray(listProductCategories, "Title", "TV and Video", "Parent", "1")
            AddItemArray(listProductCategories, "Title", "Cell Phones", "Parent", "1")
            AddItemArray(listProductCategories, "Title", "Software", "Parent", "1")
            AddItemArray(listProductCategories, "Title", "Computer Hardware", "Parent", "1")

            AddItemArray(listProductCategories, "Title", "Books", "Parent", "2")
            AddItemArray(listProductCategories, "Title", "Magazines", "Parent", "2")

            AddItemArray(listProductCategories, "Title", "Bikes", "Parent", "3")
            AddItemArray(listProductCategories, "Title", "Fitness", "Parent", "3")

            AddItemArray(listProductCategories, "Title", "Car Electronics", "Parent", "4")
            AddItemArray(listProductCategories, "Title", "Motorsycles", "Parent", "4")

            AddItemArray(listProductCategories, "Title", "Furnitute", "Parent", "5")
            AddItemArray(listProductCategories, "Title", "Hand Tools", "Parent", "5")
            AddItemArray(listProductCategories, "Title", "Appliances", "Parent", "5")

            '--> Product Attributes
            Dim listProductAttributes As SPList = AddList(newWeb, "Product Attributes", "Product Attributes List")

            ' These titles are the attribute names that the XML in the Products Attributes column
            ' refers to by text, not by ID.
            AddItemArray(listProductAttributes, "Title", "Size")
            AddItemArray(listProductAttributes, "Title", "Color")
            AddItemArray(listProductAttributes, "Title", "Guarantee")
            AddItemArray(listProductAttributes, "Title", "SerialNo")
            AddItemArray(listProductAttributes, "Title", "Shipping Weight")

            '--> Products
            Dim listProducts As SPList = AddList(newWeb, "Products", "Products List")
            ' Products point at leaf categories: "6" is TV and Video, "7" is Cell Phones and "9"
            ' is Computer Hardware.
            AddLookupField(listProducts, "Category", "Category", listProductCategories, "Title")
            AddNumberField(listProducts, "Price", "Price", False, 0)
            AddNumberField(listProducts, "CustomerReviews", "Customer Reviews", False, 0)
            ' A non-rich multi-line text field holds the XML below as a text value. Each Record
            ' pairs an Attribute name with a Value and may also carry an Inactive flag.
            AddMultiLineTextField(listProducts, "Attributes", "Attributes", False, False, "", False)


            ' Product IDs follow insertion order: 1 is LCD TV 37 inch, 3 Projector XDF 234, 4 HS
            ' Mobile Phone 4 and 6 WFD Hard Disk 1TB. The Orders rows refer to these IDs.
            AddItemArray(listProducts, "Title", "LCD TV 37 inch", "Category", "6", "Price", 480, "CustomerReviews", 57, "Attributes", "<Values><Record><Field Name=""Attribute"">Color</Field><Field Name=""Value"">Red</Field></Record><Record><Field Name=""Attribute"">Size</Field><Field Name=""Inactive"">true</Field><Field Name=""Value"">13x23 inch</Field></Record><Record><Field Name=""Attribute"">Shipping Weight</Field><Field Name=""Value"">1.7 K</Field></Record></Values>")
            AddItemArray(listProducts, "Title", "LCD TV 42 inch", "Category", "6", "Price", 590, "CustomerReviews", 85, "Attributes", "<Values><Record><Field Name=""Attribute"">SerialNo</Field><Field Name=""Value"">GF3298-22</Field></Record><Record><Field Name=""Attribute"">Color</Field><Field Name=""Value"">Dark Blue</Field></Record></Values>")
            AddItemArray(listProducts, "Title", "Projector XDF 234", "Category", "6", "Price", 870, "CustomerReviews", 36, "Attributes", "<Values><Record><Field Name=""Attribute"">SerialNo</Field><Field Name=""Value"">9849283949208</Field></Record><Record><Field Name=""Attribute"">Guarantee</Field><Field Name=""Value"">2 years</Field></Record></Values>")
            AddItemArray(listProducts, "Title", "HS Mobile Phone 4", "Category", "7", "Price", 430, "CustomerReviews", 26, "Attributes", "<Values><Record><Field Name=""Attribute"">Shipping Weight</Field><Field Name=""Value"">2.3K</Field></Record><Record><Field Name=""Attribute"">SerialNo</Field><Field Name=""Inactive"">true</Field><Field Name=""Value"">PO-L-988473764</Field></Record></Values>")
            AddItemArray(listProducts, "Title", "PH Tablet 9 inch", "Category", "9", "Price", 399, "CustomerReviews", 55, "Attributes", "<Values><Record><Field Name=""Attribute"">SerialNo</Field><Field Name=""Value"">8800-76546</Field></Record><Record><Field Name=""Attribute"">Color</Field><Field Name=""Value"">Black</Field></Record></Values>")
            AddItemArray(listProducts, "Title", "WFD Hard Disk 1TB", "Category", "9", "Price", 98, "CustomerReviews", 87, "Attributes", "<Values><Record><Field Name=""Attribute"">SerialNo</Field><Field Name=""Value"">WDR78-1928033-3</Field></Record><Record><Field Name=""Attribute"">Size</Field><Field Name=""Inactive"">true</Field><Field Name=""Value"">12x9x2 cm</Field></Record></Values>")
            AddItemArray(listProducts, "Title", "WFD Hard Disk 500GB", "Category", "9", "Price", 65, "CustomerReviews", 98, "Attributes", "<Values><Record><Field Name=""Attribute"">Guarantee</Field><Field Name=""Value"">36 months</Field></Record><Record><Field Name=""Attribute"">SerialNo</Field><Field Name=""Value"">MNB-9989-1123</Field></Record></Values>")
            AddItemArray(listProducts, "Title", "TRS Printer and Scanner", "Category", "9", "Price", 386, "CustomerReviews", 43, "Attributes", "<Values><Record><Field Name=""Attribute"">SerialNo</Field><Field Name=""Value"">0989-112039-223</Field></Record><Record><Field Name=""Attribute"">Guarantee</Field><Field Name=""Value"">1 year</Field></Record></Values>")

            '--> Orders
            Dim listOrders As SPList = AddList(newWeb, "Orders", "Orders List")
            AddLookupField(listOrders, "Customer", "Customer", listCustomers, "Title", True)
            AddLookupField(listOrders, "Product", "Product", listProducts, "Title", True)
            ' A required date with no default. The rows below pass DateTime.Today shifted back by
            ' some days, so the stored dates depend on the day the demo is built.
            AddDateField(listOrders, "OrderDate", "Order Date", True, Nothing)
            ' All three number fields are required; Quantity gets a default of 1, while Price and
            ' Amount get 0.
            AddNumberField(listOrders, "Quantity", "Quantity", True, 1)
            AddNumberField(listOrders, "Price", "Price", True, 0)
            AddNumberField(listOrders, "Amount", "Amount", True, 0)


            ' Customer and Product are item IDs in insertion order (customer 1 = BELRELIO Components,
            ' product 1 = LCD TV 37 inch). Price is stored per order, apart from the product's own
            ' Price. Amount is stored as passed and nothing here computes it; in this row it equals 2
            ' × 380 = 760.
            AddItemArray(listOrders, "Title", "BELRELIO Components : LCD TV 37 inch (2)", "Customer", 1, "Product", 1, "OrderDate", DateTime.Today, "Quantity", 2, "Price", 380, "Amount", 760)
            ' Example: quantity 3 at a price of 430 gives an Amount of 1290, which is passed as a
            ' literal.
            AddItemArray(listOrders, "Title", "BELRELIO Components : Projector XDF 234 (3)", "Customer", 1, "Product", 3, "OrderDate", DateTime.Today.AddDays(-2), "Quantity", 3, "Price", 430, "Amount", 1290)
            AddItemArray(listOrders, "Title", "RCMPR S.A. : Projector XDF 234 (3)", "Customer", 2, "Product", 3, "OrderDate", DateTime.Today.AddDays(-8), "Quantity", 3, "Price", 430, "Amount", 1290)
            AddItemArray(listOrders, "Title", "WebMasters inc : HS Mobile Phone 4 (3)", "Customer", 3, "Product", 4, "OrderDate", DateTime.Today.AddDays(-12), "Quantity", 3, "Price", 415, "Amount", 1120)
            AddItemArray(listOrders, "Title", "WebMasters incs : Projector XDF 234 (3)", "Customer", 3, "Product", 3, "OrderDate", DateTime.Today.AddDays(-2), "Quantity", 3, "Price", 430, "Amount", 1290)
            AddItemArray(listOrders, "Title", "RCMPR S.A. : HS Mobile Phone 4 (10)", "Customer", 2, "Product", 4, "OrderDate", DateTime.Today.AddDays(-20), "Quantity", 10, "Price", 350, "Amount", 3500)
            AddItemArray(listOrders, "Title", "RCMPR S.A. : WFD Hard Disk 1TB (2)", "Customer", 2, "Product", 6, "OrderDate", DateTime.Today.AddDays(-15), "Quantity", 2, "Price", 90, "Amount", 180)

            ' Register opens its own site and web by URL and looks each list up by title, so it
            ' must run after all eight lists exist.
            Register(parentSiteUrl, newSiteUrl)

            ' Failures inside this call are only reported through Progress, so CreateDemo still
            ' returns normally.
            AddCustomizations(newWeb)
            ' Disposed only here, after the customizations are written; parentSite is disposed by
            ' the Using block.
            newWeb.Dispose()
        End Using

    End Sub

    ''' <summary>
    ''' Replaces the stored form definitions for the new web. Rows in the root web's customizations
    ''' list whose ListUrl matches this web are deleted first, then one row is added per demo list
    ''' from its template file. In each template a fixed base URL is rewritten to web.Url. On farm
    ''' build major version 14 or later, every HAlign="Left" also becomes HAlign="Center". A missing
    ''' file produces an empty Metadata value rather than an error.
    ''' </summary>
    Private Sub AddCustomizations(ByVal web As SPWeb)
        Try
            RaiseEvent Progress(SiteUrl & " : Adding Customizations")

            ' The list is fetched by title from the site collection's root web. If it is missing,
            ' the indexer throws, the Catch reports it, and no customization is added.
            Dim listCustomizations As SPList = web.Site.RootWeb.Lists("BELRELIO PowerWebForms Customizations")
            Dim csFolderPath As String = ExtractFolderPath
            ' Matching items are collected first and deleted afterwards, so the Items collection
            ' is not changed while it is being enumerated.
            Dim itemsToDelete As New List(Of SPListItem)
            For Each i As SPListItem In listCustomizations.Items
                ' Prefixing "" turns a null ListUrl into an empty string, so items without one
                ' compare without an exception and never match.
                If ("" & i("ListUrl")).ToLower(CI_IS) = web.Url.ToLower(CI_IS) Then
                    itemsToDelete.Add(i)
                End If
            Next
            For Each i As SPListItem In itemsToDelete
                i.Delete()
            Next
            ' BuildVersion is read once here and decides the alignment rewrite for every template
            ' below.
            Dim farm As SPFarm = SPFarm.Local

            RaiseEvent Progress(SiteUrl & " : Adding Customization for Cities list")
            ' The file name is "CST." plus the list title plus ".Item.txt". The customization
            ' Title below is the same name without the prefix and the extension.
            Dim filePath As String = csFolderPath & "\" & "CST.Cities.Item.txt"
            Dim fileContents As String = GetFileContents(filePath)
            ' The replacement is exact and case-sensitive, so only occurrences written in exactly
            ' this form in the template are rewritten.
            fileContents = fileContents.Replace("http://devserver.example/PowerFormsDemoSiteHTML", web.Url)
            ' Example: a farm with build version 14.x or higher gets centered alignment, while a
            ' 12.x farm keeps the template's Left.
            If (farm.BuildVersion.Major >= 14) Then
                fileContents = fileContents.Replace("HAlign=""Left""", "HAlign=""Center""")
            End If
            ' The arguments are Title, content type, ListUrl, ListName and Metadata. ListUrl is
            ' the web URL, which the deletion step above matches on a later run.
            AddCustomization(listCustomizations, "Cities.Item", "Item", web.Url, "Cities", fileContents)

            RaiseEvent Progress(SiteUrl & " : Adding Customization for Contacts list")
            filePath = csFolderPath & "\" & "CST.Contacts.Item.txt"
            fileContents = GetFileContents(filePath)
            fileContents = fileContents.Replace("http://devserver.example/PowerFormsDemoSiteHTML", web.Url)
            If (farm.BuildVersion.Major >= 14) Then
                fileContents = fileContents.Replace("HAlign=""Left""", "HAlign=""Center""")
            End If
            AddCustomization(listCustomizations, "Contacts.Item", "Item", web.Url, "Contacts", fileContents)

            RaiseEvent Progress(SiteUrl & " : Adding Customization for Countries list")
            filePath = csFolderPath & "\" & "CST.Countries.Item.txt"
            fileContents = GetFileContents(filePath)
            fileContents = fileContents.Replace("http://devserver.example/PowerFormsDemoSiteHTML", web.Url)
            If (farm.BuildVersion.Major >= 14) Then
                fileContents = fileContents.Replace("HAlign=""Left""", "HAlign=""Center""")
            End If
            AddCustomization(listCustomizations, "Countries.Item", "Item", web.Url, "Countries", fileContents)

            RaiseEvent Progress(SiteUrl & " : Adding Customization for Customers list")
            filePath = csFolderPath & "\" & "CST.Customers.Item.txt"
            fileContents = GetFileContents(filePath)
            fileContents = fileContents.Replace("http://devserver.example/PowerFormsDemoSiteHTML", web.Url)
            If (farm.BuildVersion.Major >= 14) Then
                fileContents = fileContents.Replace("HAlign=""Left""", "HAlign=""Center""")
            End If
            AddCustomization(listCustomizations, "Customers.Item", "Item", web.Url, "Customers", fileContents)

            RaiseEvent Progress(SiteUrl & " : Adding Customization for Orders list")
            filePath = csFolderPath & "\" & "CST.Orders.Item.txt"
            fileContents = GetFileContents(filePath)
            fileContents = fileContents.Replace("http://devserver.example/PowerFormsDemoSiteHTML", web.Url)
            If (farm.BuildVersion.Major >= 14) Then
                fileContents = fileContents.Replace("HAlign=""Left""", "HAlign=""Center""")
            End If
            AddCustomization(listCustomizations, "Orders.Item", "Item", web.Url, "Orders", fileContents)

            RaiseEvent Progress(SiteUrl & " : Adding Customization for Product Attributes list")
            filePath = csFolderPath & "\" & "CST.Product Attributes.Item.txt"
            fileContents = GetFileContents(filePath)
            fileContents = fileContents.Replace("http://devserver.example/PowerFormsDemoSiteHTML", web.Url)
            If (farm.BuildVersion.Major >= 14) Then
                fileContents = fileContents.Replace("HAlign=""Left""", "HAlign=""Center""")
            End If
            AddCustomization(listCustomizations, "Product Attributes.Item", "Item", web.Url, "Product Attributes", fileContents)

            RaiseEvent Progress(SiteUrl & " : Adding Customization for Categories list")
            filePath = csFolderPath & "\" & "CST.Product Categories.Item.txt"
            fileContents = GetFileContents(filePath)
            fileContents = fileContents.Replace("http://devserver.example/PowerFormsDemoSiteHTML", web.Url)
            If (farm.BuildVersion.Major >= 14) Then
                fileContents = fileContents.Replace("HAlign=""Left""", "HAlign=""Center""")
            End If
            AddCustomization(listCustomizations, "Product Categories.Item", "Item", web.Url, "Product Categories", fileContents)

            RaiseEvent Progress(SiteUrl & " : Adding Customization for Products list")
            filePath = csFolderPath & "\" & "CST.Products.Item.txt"
            fileContents = GetFileContents(filePath)
            fileContents = fileContents.Replace("http://devserver.example/PowerFormsDemoSiteHTML", web.Url)
            If (farm.BuildVersion.Major >= 14) Then
                fileContents = fileContents.Replace("HAlign=""Left""", "HAlign=""Center""")
            End If
            AddCustomization(listCustomizations, "Products.Item", "Item", web.Url, "Products", fileContents)

        Catch ex As Exception
            ' Only the message is reported. Customizations added before the failure stay in the
            ' list.
            RaiseEvent Progress(SiteUrl & " : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole file as UTF-8. When the file does not exist, it returns "" and reports
    ''' through Progress, so callers carry on with empty contents.
    ''' </summary>
    Private Function GetFileContents(ByVal file As String) As String
        Dim contents As String = ""

        If IO.File.Exists(file) Then

            Dim customFile As StreamReader = New StreamReader(file, System.Text.Encoding.UTF8)
            contents = customFile.ReadToEnd
            customFile.Close()
        Else
            RaiseEvent Progress(SiteUrl & " : Error getting contents of file " & file)
        End If
        Return contents
    End Function

    ''' <summary>
    ''' Writes one row into the customizations list, with Condition always set to an empty string;
    ''' Update commits the row.
    ''' </summary>
    Private Sub AddCustomization(ByVal list As SPList, ByVal title As String, ByVal ct As String, ByVal url As String, ByVal listName As String, ByVal meta As String)
        Dim newItem As SPListItem = list.Items.Add
        newItem("Title") = title
        newItem("ContentTypeName") = ct
        newItem("ListUrl") = url
        newItem("ListName") = listName
        newItem("Metadata") = meta
        newItem("Condition") = ""
        newItem.Update()
    End Sub

#Region "New Lists / Fields"

    ''' <summary>
    ''' Creates a custom list from the generic template, reloads it by the returned ID and shows it
    ''' on Quick Launch. Register later fetches these lists by title, so the title passed here
    ''' matters.
    ''' </summary>
    Private Function AddList(ByVal web As SPWeb, ByVal title As String, ByVal descr As String) As SPList
        RaiseEvent Progress(SiteUrl & " : Adding List " & title)

        Dim listId As Guid = web.Lists.Add(title, descr, SPListTemplateType.GenericList)
        ' Commits the web before the list is fetched by ID and changed.
        web.Update()
        Dim list As SPList = web.Lists.Item(listId)
        list.OnQuickLaunch = True
        list.Update()
        Return list
    End Function

    ''' <summary>
    ''' Creates the field with name used as both internal name and title, adds it, then fetches it
    ''' back and renames only the Title. Example: "LastName" with "Last Name" keeps LastName as the
    ''' internal name while the column shows Last Name. The other field helpers follow the same add,
    ''' fetch, rename order.
    ''' </summary>
    Private Function AddTextField(ByVal list As SPList, ByVal name As String, ByVal displayName As String, ByVal required As Boolean, ByVal defaultValue As String, Optional ByVal addToDefaultView As Boolean = True) As SPField
        Dim newField As New SPField(list.Fields, name, name)
        newField.Type = SPFieldType.Text
        newField.Required = required
        newField.DefaultValue = defaultValue
        list.Fields.Add(newField)
        ' The field is fetched by name, which still equals its title at this point. The fetched
        ' instance is the one renamed and updated, not the object built above.
        Dim f As SPField = list.Fields(name)
        f.Title = displayName
        f.Update()

        If addToDefaultView Then AddFieldToView(list, list.DefaultView.Title, name)

        Return f
    End Function

    ''' <summary>
    ''' The field is shown as a date only. defaultValue is passed as a string, and CreateDemo passes
    ''' Nothing to set no default.
    ''' </summary>
    Private Function AddDateField(ByVal list As SPList, ByVal name As String, ByVal displayName As String, ByVal required As Boolean, ByVal defaultValue As String, Optional ByVal addToDefaultView As Boolean = True) As SPField
        Dim newField As New SPFieldDateTime(list.Fields, name, name)
        newField.Type = SPFieldType.DateTime
        newField.Required = required
        newField.DisplayFormat = SPDateTimeFieldFormatType.DateOnly
        newField.DefaultValue = defaultValue
        list.Fields.Add(newField)
        Dim f As SPField = list.Fields(name)
        f.Title = displayName
        f.Update()

        If addToDefaultView Then AddFieldToView(list, list.DefaultView.Title, name)

        Return f
    End Function

    ''' <summary>
    ''' With rich set to False the field holds plain text. RichTextMode is set to Compatible either
    ''' way.
    ''' </summary>
    Private Function AddMultiLineTextField(ByVal list As SPList, ByVal name As String, ByVal displayName As String, ByVal rich As Boolean, ByVal required As Boolean, ByVal defaultValue As String, Optional ByVal addToDefaultView As Boolean = True) As SPField
        Dim newField As New SPFieldMultiLineText(list.Fields, name, name)
        newField.RichText = rich
        newField.RichTextMode = SPRichTextMode.Compatible
        newField.Type = SPFieldType.Note
        newField.Required = required
        newField.DefaultValue = defaultValue
        list.Fields.Add(newField)
        Dim f As SPField = list.Fields(name)
        f.Title = displayName
        f.Update()

        If addToDefaultView Then AddFieldToView(list, list.DefaultView.Title, name)

        Return f
    End Function

    ''' <summary>
    ''' AddLookup creates the field pointing at lookupList by its ID, and LookupField then picks
    ''' which column of that list is displayed; every call in CreateDemo passes "Title". lookupList
    ''' may be the same list, giving the self-reference used by Product Categories.
    ''' </summary>
    Private Function AddLookupField(ByVal list As SPList, ByVal name As String, ByVal displayName As String, ByVal lookupList As SPList, ByVal showField As String, Optional ByVal required As Boolean = False, Optional ByVal defaultValue As String = "", Optional ByVal addToDefaultView As Boolean = True) As SPField
        list.Fields.AddLookup(name, lookupList.ID, required)
        Dim f As SPFieldLookup = list.Fields(name)
        f.LookupField = showField
        f.DefaultValue = defaultValue
        f.Title = displayName
        f.Update()

        If addToDefaultView Then AddFieldToView(list, list.DefaultView.Title, name)

        Return f
    End Function

    ''' <summary>
    ''' defaultValue is a Double converted to a string for DefaultValue, so 0 becomes "0" and 1
    ''' becomes "1".
    ''' </summary>
    Private Function AddNumberField(ByVal list As SPList, ByVal name As String, ByVal displayName As String, ByVal required As Boolean, ByVal defaultValue As Double, Optional ByVal addToDefaultView As Boolean = True) As SPField
        Dim newField As New SPField(list.Fields, name, name)
        newField.Type = SPFieldType.Number
        newField.Required = required
        newField.DefaultValue = defaultValue
        list.Fields.Add(newField)

        Dim f As SPField = list.Fields(name)
        f.Title = displayName
        f.Update()

        If addToDefaultView Then AddFieldToView(list, list.DefaultView.Title, name)

        Return f
    End Function

    ''' <summary>
    ''' The choices are added to the re-fetched field and saved by its Update call.
    ''' </summary>
    Private Function AddChoiceField(ByVal list As SPList, ByVal name As String, ByVal displayName As String, ByVal required As Boolean, ByVal choices As String(), ByVal defaultValue As String, Optional ByVal addToDefaultView As Boolean = True) As SPField
        Dim newField As New SPFieldChoice(list.Fields, name, name)
        newField.Type = SPFieldType.Choice
        newField.Required = required
        newField.DefaultValue = defaultValue
        list.Fields.Add(newField)

        Dim f As SPFieldChoice = list.Fields(name)
        f.Title = displayName
        f.Choices.AddRange(choices)
        f.Update()

        If addToDefaultView Then AddFieldToView(list, list.DefaultView.Title, name)

        Return f
    End Function

    ''' <summary>
    ''' Fetches the view by title and appends the field, so columns appear in the order the helpers
    ''' are called. The lookup throws if no view has that title.
    ''' </summary>
    Private Sub AddFieldToView(ByVal list As SPList, ByVal viewName As String, ByVal fieldName As String)
        Dim v As SPView = list.Views(viewName)
        v.ViewFields.Add(fieldName)
        v.Update()
    End Sub

#End Region

#Region "Add Item (New List Class)"

    ''' <summary>
    ''' The one-pair and two-pair shortcuts wrap their arguments in a FieldValue list and pass it to
    ''' the core AddItem.
    ''' </summary>
    Private Function AddItem(ByVal list As SPList, ByVal name1 As String, ByVal value1 As Object) As SPListItem
        Dim data As New List(Of FieldValue)
        data.Add(New FieldValue(name1, value1))
        Return AddItem(list, data)
    End Function

    Private Function AddItem(ByVal list As SPList, ByVal name1 As String, ByVal value1 As Object, ByVal name2 As String, ByVal value2 As Object) As SPListItem
        Dim data As New List(Of FieldValue)
        data.Add(New FieldValue(name1, value1))
        data.Add(New FieldValue(name2, value2))
        Return AddItem(list, data)
    End Function

    ''' <summary>
    ''' Takes alternating name and value arguments, and the loop steps by two because i is advanced
    ''' inside the body and again by Next. Example: ("Title","Paris","Country","1") gives the pairs
    ''' Title=Paris and Country=1. With an odd count, the trailing name has no value and is dropped.
    ''' </summary>
    Private Function AddItemArray(ByVal list As SPList, ByVal ParamArray parameters() As Object) As SPListItem
        Dim data As New List(Of FieldValue)
        For i As Integer = 0 To parameters.Length - 1
            Dim name As String = parameters(i)
            Dim val As Object = Nothing
            i += 1
            If parameters.Length > i Then
                val = parameters(i)
                data.Add(New FieldValue(name, val))
            End If
        Next

        Return AddItem(list, data)
    End Function

    ''' <summary>
    ''' Creates the item, assigns each value by field name in list order, and commits once with
    ''' Update. If a name repeats, the later value wins. Lookup values such as "1" are assigned
    ''' unchanged.
    ''' </summary>
    Private Function AddItem(ByVal list As SPList, ByVal data As List(Of FieldValue)) As SPListItem
        Dim i As SPListItem = list.Items.Add
        For Each f As FieldValue In data
            i(f.FieldName) = f.Data
        Next
        i.Update()
        Return i
    End Function

#End Region

#Region "Customizations"

    ''' <summary>
    ''' Opens a fresh site and web for the new subsite; both are disposed by the Using blocks. For
    ''' each of the eight demo lists, looked up by title, it calls the Utils registration routine
    ''' for the new, edit and display forms with content type "item". Despite its name, newSiteUrl
    ''' holds the parent URL, and newWebUrl holds the relative subsite name.
    ''' </summary>
    Private Sub Register(ByVal parentUrl As String, ByVal webUrl As String)
        Dim newSiteUrl As String = parentUrl
        Dim newWebUrl As String = webUrl

        RaiseEvent Progress(SiteUrl & " : Opening sites for registration...")
        Using site As New SPSite(newSiteUrl)
            Using web As SPWeb = site.OpenWeb(newWebUrl)
                ' Set on both objects before the registration calls change the lists.
                web.AllowUnsafeUpdates = True
                site.AllowUnsafeUpdates = True
                Dim list As SPList
                ' Never changed, so every registration call receives False here.
                Dim updateDefault As Boolean = False
                Dim lists() As String = {"Countries", "Cities" _
                                            , "Customers", "Contacts" _
                                            , "Product Categories", "Products", "Product Attributes" _
                                            , "Orders"}
                For Each l As String In lists

                    ' Indexing by title throws if one of these lists was not created or has been
                    ' renamed.
                    list = web.Lists.Item(l)

                    RaiseEvent Progress(SiteUrl & " : Registering " & l & " ...")

                    Utils.RegisterPowerFormsOnList(web, list.ID.ToString, Utils.SharepointFormType.NewForm, "item", False, updateDefault)
                    Utils.RegisterPowerFormsOnList(web, list.ID.ToString, Utils.SharepointFormType.EditForm, "item", False, updateDefault)
                    Utils.RegisterPowerFormsOnList(web, list.ID.ToString, Utils.SharepointFormType.DispForm, "item", False, updateDefault)

                Next

                RaiseEvent Progress(SiteUrl & " : Registration Complete")
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes the Metadata of each customization row whose ListUrl matches listUrl
    ''' (case-insensitive) to "&lt;Title&gt;.txt" beside the running executable, in UTF-8,
    ''' overwriting any existing file. Example: a row titled "Cities.Item" gives Cities.Item.txt,
    ''' while AddCustomizations reads CST.Cities.Item.txt. A saved file therefore needs that prefix
    ''' before it can be read back.
    ''' </summary>
    Private Sub SaveCustomizations(ByVal web As SPWeb, ByVal listUrl As String)
        RaiseEvent Progress(SiteUrl & " : Saving Customizations")
        Dim listCustomizations As SPList = web.Site.RootWeb.Lists("BELRELIO PowerWebForms Customizations")
        For Each i As SPListItem In listCustomizations.Items
            If ("" & i("ListUrl")).ToLower(CI_IS) = listUrl.ToLower(CI_IS) Then
                RaiseEvent Progress(SiteUrl & " : Saving " & i("Title") & " customization")
                ' Application.ExecutablePath comes from Windows Forms, and the path is computed
                ' again for each matching row.
                Dim currentDirectory As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
                Dim file As New StreamWriter(currentDirectory & "\" & i("Title") & ".txt", False, System.Text.Encoding.UTF8)
                Dim value As String = "" & i("Metadata")
                file.Write(value)
                file.Close()
            End If
        Next
        RaiseEvent Progress(SiteUrl & " : Saving Customizations Completed")

    End Sub

#End Region

End Class
