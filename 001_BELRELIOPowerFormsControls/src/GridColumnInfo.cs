/*
 * Turns the text in ColumnWidth into a WPF GridLength, then into a DataGridLength. The DataGrid
 * value is derived from the Grid one, so the two always agree.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using BELRELIO.PowerForms.Core;

namespace BELRELIO.PowerForms.Controls {
	public class GridColumnInfo {
		public string FieldName { get; set; }
		public string Header { get; set; }
		public string ColumnWidth { get; set; }
		public string DisplayFormat { get; set; }
		/// <summary>
		/// An empty value or "*" gives one star, and "auto" in any case gives Auto. Any other text
		/// is read as pixels: "120" gives 120, and text that does not parse gives 0.
		/// </summary>
		public GridLength GetColumnGridLength() {
			if (string.IsNullOrEmpty(this.ColumnWidth)) {
				return new GridLength(1d, GridUnitType.Star);
			}
			if (this.ColumnWidth == "*") {
				return new GridLength(1d, GridUnitType.Star);
			}
			if (this.ColumnWidth.ToLower(Localizer.CI_US) == "auto") {
				return new GridLength(1d, GridUnitType.Auto);
			}
			double width = 0;
			double.TryParse(this.ColumnWidth, out width);
			return new GridLength(width);
		}
		public DataGridLength GetDataColumnGridLength() {
			GridLength gl = this.GetColumnGridLength();
			// Maps each unit type to its DataGrid equivalent and keeps the value unchanged.
			if (gl.GridUnitType == GridUnitType.Auto) {
				return new DataGridLength(gl.Value, DataGridLengthUnitType.Auto);
			} else if (gl.GridUnitType == GridUnitType.Star) {
				return new DataGridLength(gl.Value, DataGridLengthUnitType.Star);
			} else {
				return new DataGridLength(gl.Value, DataGridLengthUnitType.Pixel);
			}
		}
	}
}
