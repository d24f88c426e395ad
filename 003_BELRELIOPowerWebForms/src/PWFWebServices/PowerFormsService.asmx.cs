/*
 * Declares plain data classes that carry requests and results as XML, each placed in the same XML
 * namespace by its XmlType attribute. The classes have no logic, only public auto-properties, so
 * XmlSerializer reads and writes them through the public getters and setters. Every class named
 * with Result, except CompressedResult, pairs its payload with an ErrorMessage string.
 */
using System;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms.PWFWebServices
{
	#region Classes

	/// <summary>
	/// Serializable allows runtime serialization, and XmlType sets the namespace of the type's XML.
	/// Changing the namespace here changes the qualified element names the type produces.
	/// </summary>
	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class WebServiceCall
	{ 
		public string Name { get; set; }
		public string StoredCredentials { get; set; }
		public string ContextUrl { get; set; }		
		public string Url { get; set; }
		public string MethodName { get; set; }
		public string XmlNs { get; set; }
		public string XPathQuery { get; set; }
		/// <summary>
		/// A bool is a value type, so it is always written, and it reads as false when its element
		/// is absent.
		/// </summary>
		public bool HandleNamespaces { get; set; }
		public string XML { get; set; }
		/// <summary>
		/// Arrays are written as wrapped lists of elements, and a null array is left out of the XML
		/// by default.
		/// </summary>
		public ListItemValue[] Parameters { get; set; }
		public ListItemValue[] Headers { get; set; }
		public string[] Attributes { get; set; }
		public string[] AttributeHeaders { get; set; }
		public string ParametersAsString { get; set; }
		public string HeadersAsString { get; set; }
	}


	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class FormTemplateResult
	{
		public FormTemplate Template { get; set; }
		public string ErrorMessage { get; set; }
	}

	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class StringArrayResult
	{
		public string[] Result { get; set; }
		public string ErrorMessage { get; set; }
	}

	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class JsonSerializedResult
	{
		public string ErrorMessage { get; set; }
		public string Result { get; set; }
	}

	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class DataCommand
	{
		public ListItem DataItem { get; set; }
		public string Action { get; set; }
		public string ListUrl { get; set; }
		public string ListIdOrName { get; set; }
		public string FolderName { get; set; }
		public string FSObjectType { get; set; }
	}
	
	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class BoolResult
	{
		/// <summary>
		/// Success defaults to false, so a BoolResult left unset reads as unsuccessful.
		/// </summary>
		public bool Success { get; set; }
		public string ErrorMessage { get; set; }
	}

	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class CompressedResult
	{
		// Col1, Col2, ...
        public string[] ColumnNames { get; set; }
	}
	
	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class ListItemCollectionResult
	{
		public ListItem[] ListItems { get; set; }
		public string ErrorMessage { get; set; }

		/// <summary>
		/// ListItemCollectionResult can carry a CompressedResult beside ListItems and ErrorMessage.
		/// </summary>
		public CompressedResult Compressed { get; set; }
	}

	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class VoidResult
	{
		/// <summary>
		/// VoidResult carries no payload, only the error text.
		/// </summary>
		public string ErrorMessage { get; set; }
	}

	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class Attachment
	{
		public string Filename { get; set; }
		public string FullPath { get; set; }
	}
	
	[Serializable]
	[XmlType(Namespace = "http://forms-services.example/")]
	public class AttachmentsResult
	{
		public Attachment[] Attachments { get; set; }
		public string ErrorMessage { get; set; }
	}

	#endregion
}
