/*
 * Describes a tab section's header, identifier, width and place in a grid (row, column and their
 * spans), with a nested list of sections. Serialize writes only the ID and grid placement as a
 * single TS XML element, and Deserialize reads them back. The grid setters clamp values to their
 * minimums, but Deserialize writes the backing fields directly and bypasses that clamping.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml.Serialization;
using System.Xml.Linq;
 
namespace BELRELIO.PowerWebForms
{
    public class TabSection 
    {
        private string _Header;
        public string Header
        {
            get
            {
                return _Header;
            }
            set
            {
                _Header = value;
            }
        }

        /// <summary>
        /// Empty until first read, then set to a new uppercase GUID with hyphens (36 characters).
        /// Serialize always reads ID, so every written TS element carries one.
        /// </summary>
        private string _ID;
        public string ID
        {
            get
            {
                if (string.IsNullOrEmpty(_ID))
                {
                    _ID = Guid.NewGuid().ToString().ToUpper(Utils.CI_US);
                }
                return _ID;
            }
            set
            {
                _ID = value;
            }
        }

        private string _Width = null;
        public string Width
        {
            get
            {
                return _Width;
            }
            set
            {
                _Width = value;
            }
		}

        /// <summary>
        /// The setter clamps negatives to 0. GridColumn works the same way, and the two span
        /// setters clamp to at least 1.
        /// </summary>
        private int _GridRow = 0;
        public int GridRow
        {
            get
            {
                return _GridRow;
            }
            set
            {
                if (value < 0) value = 0;
                _GridRow = value;
            }
        }

        private int _GridRowSpan = 1;

        public int GridRowSpan
        {
            get
            {
                return _GridRowSpan;
            }
            set
            {
                if (value < 1) value = 1;
                _GridRowSpan = value;
            }
        }


        private int _GridColumn = 0;

        public int GridColumn
        {
            get
            {
                return _GridColumn;
            }
            set
            {
                if (value < 0) value = 0;
                _GridColumn = value;
            }
        }



        private int _GridColumnSpan = 1;

        public int GridColumnSpan
        {
            get
            {
                return _GridColumnSpan;
            }
            set
            {
                if (value < 1) value = 1;
                _GridColumnSpan = value;
            }
        }



        /// <summary>
        /// Created on first read. Neither Serialize nor Deserialize touches this list, Header or
        /// Width.
        /// </summary>
        private List<FormSection> _Sections;

        public List<FormSection> Sections
        {
            get
            {
                if (_Sections == null)
                {
                    _Sections = new List<FormSection>();
                }
                return _Sections;
            }
        }
        /// <summary>
        /// Write in string format
        /// </summary>
        /// <returns></returns>
        public string Serialize()
        {
            StringBuilder xRes = new StringBuilder();
            xRes.Append("<TS ID=\"" + Utils.ClearXml(ID) + "\" ");

            // Values at their defaults (row and column 0, spans 1) are omitted, and Deserialize
            // then keeps the field's current value for them. For example, row 2 with span 1 yields
            // only ID and Row="2".
            if (GridRow > 0)
            {
                xRes.Append("Row=\"" + GridRow.ToString() + "\" ");
            }
            if (GridColumn > 0)
            {
                xRes.Append("Col=\"" + GridColumn.ToString() + "\" ");
            }
            if (GridRowSpan > 1)
            {
                xRes.Append("RowSpan=\"" + GridRowSpan.ToString() + "\" ");
            }
            if (GridColumnSpan > 1)
            {
                xRes.Append("ColSpan=\"" + GridColumnSpan.ToString() + "\" ");
            }

            xRes.Append(" />");
            return xRes.ToString();
        }



        public void Deserialize(XElement x)
        {
            if (x.Attribute("ID") != null)
            {
                ID = x.Attribute("ID").Value;
            }
            if (x.Attribute("Row") != null)
            {
                // TryParse writes straight into the field, bypassing the setter clamps: "-3"
                // stores -3, and text that fails to parse stores 0, which for the two spans is
                // below the setters' minimum of 1.
                int.TryParse((x.Attribute("Row").Value), out _GridRow);
            }
            if (x.Attribute("Col") != null)
            {
                int.TryParse((x.Attribute("Col").Value), out _GridColumn);
            }
            if (x.Attribute("RowSpan") != null)
            {
                int.TryParse((x.Attribute("RowSpan").Value), out _GridRowSpan);
            }
            if (x.Attribute("ColSpan") != null)
            {
                int.TryParse((x.Attribute("ColSpan").Value), out _GridColumnSpan);
            }
            
        }


    }
}
