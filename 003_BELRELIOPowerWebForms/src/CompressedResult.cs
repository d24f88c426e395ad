/*
 * Flattens a set of ListItem rows into a list of column names and one delimited string per row.
 * Each row string holds that row's values in column order, separated by @, with any @ inside a
 * value escaped as \@.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Security.Principal;
using System.Text;
using System.Web;
using System.Web.Caching;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms
{
	public class CompressedResult
	{
		private string[] _Values;
		private List<string> _ColumnNames = new List<string>();
		private List<ListItem> _Items = new List<ListItem>();

		public CompressedResult()
		{

		}
		/// <summary>
		/// Column names are collected in first-seen order without duplicates, which fixes where
		/// each value sits in the Values strings.
		/// </summary>
		public CompressedResult(ListItem li)
		{
			_Items.Add(li);
			foreach (ListItemValue lv in li.Values)
			{
				string ss = lv.Name;
				if (!_ColumnNames.Contains(ss))
					_ColumnNames.Add(ss);
			}

		}

		public CompressedResult(IEnumerable<ListItem> items)
		{
			_Items.AddRange(items);
			foreach (ListItem li in items)
			{
				foreach (ListItemValue lv in li.Values)
				{
					string ss = lv.Name;
					if (!_ColumnNames.Contains(ss))
						_ColumnNames.Add(ss);
				}
			}
		}

		public string[] ColumnNames
		{
			get
			{
				return _ColumnNames.ToArray();
			}
			set
			{
				// Appends rather than replaces, so names already gathered from the items stay
				// first.
				_ColumnNames.AddRange(value);
			}
		}
		public string[] Values
		{
			get
			{
				try
				{
					// An array assigned through the setter is returned instead of strings built
					// from the items.
					if (_Values != null)
						return _Values;

					List<string> items = new List<string>();
					foreach (ListItem li in _Items)
					{
						StringBuilder sb = new StringBuilder();
						int i = 0;
						foreach (string s in this.ColumnNames)
						{
							// Example: for columns A and B with values x and y@z, the row string
							// is x@y\@z.
							if (i > 0)
								sb.Append("@");
							string val = li.GetValue(s);
							val = val.Replace("@", @"\@");

							sb.Append(val);
							i++;
						}

						items.Add(sb.ToString());
					}

					return items.ToArray();
				}
				catch (System.Exception e)
				{
					throw e;
				}
			}
			set
			{
				_Values = value;
			}
		}

	}
}
