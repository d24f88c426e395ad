/*
 * Edits one FormControl of a FormTemplate. Init copies the control's settings into this editor's
 * text boxes, check boxes, combos and radio buttons, the user changes them, and ApplyChanges
 * writes them back to the same object, returning false when nothing can be applied or a value
 * source is incomplete. Init must run before ApplyChanges or any handler that reads Control. The
 * ServicesRunning counter is shared by Init and the asynchronous list loaders; while it is above
 * zero the busy indicator shows and SuspendUpdates makes Combo_Changed and Checkbox_Changed ignore
 * selection changes made while filling controls. Binding mode, value source and lookup source are
 * each a group of options whose checked member picks the visible panel and the saved properties.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;

using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Controls;
using BELRELIO.PowerForms.Lib;
using WSListInfo = BELRELIO.PowerForms.Lib.WSListInfo;
using BELRELIO.PowerForms.RunTimeDesign;

namespace BELRELIO.PowerForms
{
	/// <summary>
	/// Form Control Property Editor. Allows the user to edit all the characteristics of the FormControl object represented by this editor.
	/// </summary>
	public partial class FormControlPropertyEditor : UserControl
	{
		/// <summary>
		/// Control to Edit
		/// </summary>
		FormControl Control;

		/// <summary>
		/// Indicates if property change events should be ignored (i.e. during initialization)
		/// </summary>
		bool SuspendUpdates = false;

		/// <summary>
		/// Form Template the edited control belongs to
		/// </summary>
		FormTemplate FormTemplate;

		#region init
		/// <summary>
		/// Ctor
		/// </summary>
		public FormControlPropertyEditor()
		{
			// Raising the counter above zero sets SuspendUpdates, so the SelectionChanged events
			// raised below by assigning ItemsSource and SelectedIndex return early in
			// Combo_Changed. busyIndicator is still null at this point because InitializeComponent
			// has not run yet, which is why the setter checks it for null.
			ServicesRunning += 1; // Avoid refreshing controls during initialization

			// InitializeComponent creates every named control used from here on.
			InitializeComponent();

			// The control type combo lists the names the toolbox loader knows; Combo_Changed,
			// CheckLookupOptions and FixExtraConfiguration later resolve the selected name back
			// through ToolboxLoader.
			cmb_ControlType.ItemsSource = ToolboxLoader.GetControlTypeNames();
			cmb_HAlignment.ItemsSource = HAlignmentDataSource;
			cmb_VAlignment.ItemsSource = VAlignmentDataSource;
			// Index 0 of this source is '-', meaning no query type; Combo_Changed relies on that
			// position and on index 2 being 'Lookup'.
			cmb_LookupQueryType.ItemsSource = LookupQueryTypeDataSource;
			cmb_LookupQueryType.SelectedIndex = 0;

			// Back at zero, SuspendUpdates is cleared and the busy indicator hides.
			ServicesRunning -= 1;

			// With help turned off for the application, all six help buttons are collapsed so
			// their link menus can't be opened.
			if (!App.SHOW_HELP)
			{
				bt_GeneralHelp.Visibility = Visibility.Collapsed;
				bt_ValueHelp.Visibility = Visibility.Collapsed;
				bt_LookupHelp.Visibility = Visibility.Collapsed;
				bt_LayoutHelp.Visibility = Visibility.Collapsed;
				bt_ExtraHelp.Visibility = Visibility.Collapsed;
				bt_ScriptHelp.Visibility = Visibility.Collapsed;
			}
		}
		#endregion


		#region animation support
		/// <summary>
		/// Notifier for service started/stopped to show/hide busy indicator
		/// </summary>
		public event EventHandler ServicesRunningChanged;

		/// <summary>
		/// Backing store for ServicesRunning; the setter clamps it so it never stays below 0.
		/// </summary>
		int _ServicesRunning = 0;

		/// <summary>
		/// Service Request Counter. Incremented for each service to be run and decremented on service completes or exception
		/// </summary>
		public int ServicesRunning
		{
			get { return _ServicesRunning; }
			set
			{
				// Each change updates the busy indicator and the suppression flag together.
				// Example: two loads in flight give 2; the first completion brings 1 and the
				// editor stays suspended; the second brings 0 and updates resume. A decrement that
				// would go below zero is clamped back to 0, so an unmatched decrement can't leave
				// the counter negative and hide the indicator for a later increment.
				_ServicesRunning = value;
				if (busyIndicator != null)
				{
					// Any positive count shows the busy indicator; zero hides it.
					busyIndicator.IsBusy = _ServicesRunning > 0;
				}

				if (_ServicesRunning > 0)
				{
					SuspendUpdates = true;
				}
				else
				{
					_ServicesRunning = 0;
					SuspendUpdates = false;
				}
				// Listeners receive null EventArgs and must read ServicesRunning themselves to
				// learn the new state.
				if (this.ServicesRunningChanged != null)
				{
					ServicesRunningChanged(this, null);
				}
			}
		}
		#endregion

		/// <summary>
		/// Text of txt_LookupUrl captured when the box gains focus; LostFocus compares against it
		/// to decide whether the lists must be reloaded.
		/// </summary>
		string prevLookupUrl = "";
		string prevDetailUrl = "";
		/// <summary>
		/// Full description of the lookup list returned by the last LoadSelectedList call, or null
		/// when no source list is selected; its Views and Fields fill the view and field combos.
		/// </summary>
		WSListInfo.List SelectedList;
		string[] ValueTypeDataSource = { "Url Post", "List Query", "Web Service Call" };
		/// <summary>
		/// Choices for cmb_LookupQueryType; the stored Lookup_ConstraintQueryType is matched
		/// against these texts, and '-' is saved back as an empty string.
		/// </summary>
		string[] LookupQueryTypeDataSource = { "-", "Text", "Lookup" };
		/// <summary>
		/// The alignment texts are matched against Control.HAlignment.ToString() and
		/// Control.VAlignment.ToString() in Init, so they must keep the same spelling as those
		/// values or nothing gets selected.
		/// </summary>
		public string[] HAlignmentDataSource = { "Left", "Right", "Center" };
		public string[] VAlignmentDataSource = { "Top", "Bottom", "Center" };


		/// <summary>
		/// Config Initialization method
		/// </summary>
		/// <param name="control">FormControl to edit</param>
		/// <param name="template">FormTemplate</param>
		public void Init(FormControl control, FormTemplate template)
		{
			// Held above zero for the whole fill so that the many programmatic selection changes
			// below don't run Combo_Changed logic, such as forcing the query type or rebuilding
			// the lookup options, on half-filled values.
			ServicesRunning += 1; // Avoid refreshing controls during initialization

			// Control and FormTemplate are kept for ApplyChanges, the loader callbacks and the
			// dialog buttons; every later handler reads them.
			Control = control;

			FormTemplate = template;
			cmb_ControlType.SelectedItem = null;


			// Every editor is first reset to a neutral default, so nothing from a previously
			// edited control survives when the editor is reused for another control or when
			// control is null.
			txt_Name.Text = "";
			txt_Width.Text = "0";
			txt_Height.Text = "0";
			txt_FontSize.Text = "";
			txt_Margin.Text = "2";
			txt_ValueChangeScript.Text = "";
			chk_IsEnabled.IsChecked = false;
			chk_IsEnabledOnEdit.IsChecked = false;
			chk_IsRequired.IsChecked = false;
			chk_FontBold.IsChecked = false;
			chk_FontItalics.IsChecked = false;
			chk_TextMultiLine.IsChecked = false;
			// These colors apply only when no control is given; a real control's colors fall back
			// to Black and Transparent further down.
			txt_ForeColor.SelectedColor = Colors.Black;
			txt_BackColor.SelectedColor = Colors.White;
			txt_CellBackColor.SelectedColor = Colors.White;
			txt_DefaultValue.Text = "";
			txt_LookupEntity.Text = "";
			txt_LookupUrl.Text = "";
			// List, view and field combos lose their items here; LoadLists and LoadSelectedList
			// refill them asynchronously.
			cmb_LookupListId.ItemsSource = null;
			cmb_LookupListId.SelectedItem = null;
			
			chk_Lookup_PreloadData.IsChecked = false;
			chk_LookupStaticValues_PreloadData.IsChecked = false;
			chk_Lookup_PreloadUsers.IsChecked = false;
			chk_LookupListQuery_PreloadData.IsChecked = false;
			chk_LookupWS_PreloadData.IsChecked = false;
			chk_LookupSQLQuery_PreloadData.IsChecked = false;
			
			
			cmb_LookupViewId.ItemsSource = null;
			cmb_LookupViewId.SelectedItem = null;

			cmb_LookupListQuery.ItemsSource = null;
			cmb_LookupSQLQuery.ItemsSource = null;
			cmb_LookupWebService.ItemsSource = null;

			// These selections depend on the alignment items assigned in the constructor being in
			// place.
			cmb_HAlignment.SelectedItem = "Left";
			cmb_VAlignment.SelectedItem = "Center";

			cmb_LookupConstraintSourceFieldName.ItemsSource = null;
			cmb_LookupConstraintSourceFieldName.SelectedItem = null;
			cmb_LookupConstraintTargetFieldName.ItemsSource = null;
			cmb_LookupConstraintTargetFieldName.SelectedItem = null;
			cmb_LookupConstraintTargetFieldName.ItemsSource = null;
			cmb_LookupConstraintTargetFieldName.SelectedItem = null;
			cmb_LookupDisplayFieldName.ItemsSource = null;
			cmb_LookupDisplayFieldName.SelectedItem = null;
			cmb_LookupValueFieldName.ItemsSource = null;
			cmb_LookupValueFieldName.SelectedItem = null;
			txt_LookupStaticValues.Text = "";
			chk_LookupAllowUserDefinedChoice.IsChecked = false;
			chk_People_AllowPeopleSelectionOnly.IsChecked = false;
			txt_People_SpecificGroupToSelectFrom.Text = "";
			txt_People_FieldToShow.Text = "";
			txt_CalculationFormula.Text = "";
			txt_EnabledFormula.Text = "";
			txt_VisibilityFormula.Text = "";
			txt_ValueSQLQueryField.Text = "";
			txt_ValueListQueryField.Text = "";
			txt_ValueWebServiceField.Text = "";

			// Everything below needs a control; with none, only the counter is released and the
			// lookup panels are refreshed at the end.
			if (Control != null)
			{
				//Fill Controls

				List<string> fieldNames = new List<string>();
				// '-' stands for no field and is added before sorting; index 0 is selected as a
				// starting point before the stored field replaces it.
				fieldNames.Add("-");
				fieldNames.AddRange(FormTemplate.GetFieldNames());
				fieldNames.Sort();
				cmb_BoundField.ItemsSource = fieldNames.ToArray();
				cmb_BoundField.SelectedIndex = 0;
 
				// Set Control Mode
				if (!String.IsNullOrEmpty(Control.TargetFieldName))
				{
					// A control with a target field is treated as bound even if LabelForControl is
					// also set; label mode is used only when there is no target field, and unbound
					// when neither is set.
					cmb_BoundField.SelectedItem = Control.TargetFieldName;
					chk_ControlIsBound.IsChecked = true;
				}
				else if (!String.IsNullOrEmpty(Control.LabelForControl))
				{
					cmb_BoundField.SelectedItem = Control.LabelForControl;
					chk_ControlIsLabel.IsChecked = true;
				}
				else
				{
					chk_ControlIsUnBound.IsChecked = true;
				}
				// Both handlers are called directly because setting IsChecked to the value it
				// already has raises no Checked event; this makes ListProperty, the bound-field
				// panel, the default-value box and the bold option text match the mode just
				// chosen.
				cmb_BoundField_SelectionChanged(null, null);
				// In label mode this also forces the control type combo to 'Label'; otherwise it
				// reselects Control.ControlType.
				chk_ControlIsUnBound_Checked(null, null);


				// Set Control Type
				cmb_ControlType.SelectedItem = Control.ControlType;
				// Multi-line text only applies to TextBox; for other types the option is disabled
				// and cleared, the same rule Combo_Changed applies when the type changes.
				if (Control.ControlType != "TextBox")
				{
					chk_TextMultiLine.IsEnabled = false;
					chk_TextMultiLine.IsChecked = false;
				}

				// The free-text choice option is shown only for the three types listed, and its
				// label follows the same visibility.
				chk_LookupAllowUserDefinedChoice.Visibility = (Control.ControlType == "FillInChoiceCombo" ||
																				Control.ControlType == "MultiChoiceCheckboxes" ||
																				Control.ControlType == "MultiRadioButtons")
																				? Visibility.Visible : Visibility.Collapsed;

				lbl_LookupAllowUserDefinedChoice.Visibility = chk_LookupAllowUserDefinedChoice.Visibility;
				
				// Builds the extra-property tree for the current type from the control's stored
				// ExtraConfiguration.
				FixExtraConfiguration();
				
				// Set Properties
				txt_Name.Text = Control.Name ?? "";
				txt_Width.Text = Control.Width.ToString();
				if (Control.FontSize != null)
				{
					// Font size is written with the US culture, e.g. 10.5 as '10.5' rather than
					// '10,5', matching the US parsing in ApplyChanges; a null size leaves the box
					// empty.
					txt_FontSize.Text = Control.FontSize.Value.ToString(Localizer.CI_US);
				}
				txt_Margin.Text = Control.Margin.ToString(Localizer.CI_US);
				txt_Height.Text = Control.Height.ToString();
				txt_ValueChangeScript.Text = Control.ValueChangeScript ?? "";
				chk_IsEnabled.IsChecked = Control.IsEnabled;
				chk_IsEnabledOnEdit.IsChecked = Control.IsEnabledOnEdit;
				chk_IsRequired.IsChecked = Control.IsRequired;
				chk_FontBold.IsChecked = Control.FontBold;
				chk_FontItalics.IsChecked = Control.FontItalics;
				chk_TextMultiLine.IsChecked = Control.TextMultiLine;
				// Stored color strings are turned back into colors, with the second argument used
				// when the stored value gives none, so back colors fall to Transparent here rather
				// than the White used when no control is loaded.
				txt_ForeColor.SelectedColor = Utils.GetColor(Control.ForeColor, Colors.Black);
				txt_BackColor.SelectedColor = Utils.GetColor(Control.BackColor, Colors.Transparent);
				txt_CellBackColor.SelectedColor = Utils.GetColor(Control.CellBackColor, Colors.Transparent);
				txt_DefaultValue.Text = Control.DefaultValue ?? "";
				txt_LookupEntity.Text = Control.Lookup_Entity ?? "";
				txt_LookupUrl.Text = Control.Lookup_Url ?? "";
				// The criteria are kept as a string in the text box and summarised in lbl_Criteria
				// by FixCriteriaLabel, one line per criterion.
				txt_LookupCriteria.Text = Control.LookupCriteriaAsString() ?? "";
				FixCriteriaLabel();
				cmb_HAlignment.SelectedItem = Control.HAlignment.ToString();
				cmb_VAlignment.SelectedItem = Control.VAlignment.ToString();

				
				txt_EnabledFormula.Text = Control.EnabledFormula ?? "";
				txt_VisibilityFormula.Text = Control.VisibilityFormula ?? "";

				chk_People_AllowPeopleSelectionOnly.IsChecked = Control.People_AllowPeopleSelectionOnly;
				txt_People_SpecificGroupToSelectFrom.Text = Control.People_SpecificGroupToSelectFrom ?? "";
				txt_People_FieldToShow.Text = Control.People_FieldToShow ?? "";

				// An unknown or empty query type leaves no selection, so index 0, '-', is forced.
				Utils.SetComboValue(cmb_LookupQueryType, Control.Lookup_ConstraintQueryType ?? "", true);
				if (cmb_LookupQueryType.SelectedIndex == -1)
					cmb_LookupQueryType.SelectedIndex = 0;

				txt_LookupStaticValues.Text = Control.Lookup_StaticValuesDefinition??"";
				// When the choices come from the list column itself, the static values box becomes
				// read-only and a tooltip says why; otherwise the tooltip is cleared.
				txt_LookupStaticValues.IsReadOnly = Control.ChoicesFromListProperty;
				if (txt_LookupStaticValues.IsReadOnly)
				{
					txt_LookupStaticValues.SetValue(ToolTipService.ToolTipProperty, "Choices defined in the List Column");
				}
				else
				{
					txt_LookupStaticValues.SetValue(ToolTipService.ToolTipProperty, "");
				}

				//
				// List Queries
				//
				List<string> queryNames = new List<string>();
				// The names of the template's list queries, web service calls and SQL queries feed
				// both the value-source combos and the lookup-source combos; the same list
				// instances are shared by both.
				foreach (ListQuery query in FormTemplate.ListQueries)
				{
					queryNames.Add(query.Name);
				}

				//
				// Web Services
				//
				List<string> webservicenames = new List<string>();
				foreach (WebServiceCall webservicecall in FormTemplate.WebServiceCalls)
				{
					webservicenames.Add(webservicecall.Name);
				}

				//
				// SQL Queries
				//
				List<string> sqlqueryNames = new List<string>();
				foreach (SQLQuery query in FormTemplate.SQLQueries)
				{
					sqlqueryNames.Add(query.Name);
				}
				
				cmb_ValueListQuery.ItemsSource = queryNames;
				cmb_ValueWebService.ItemsSource = webservicenames;
				cmb_ValueSQLQuery.ItemsSource = sqlqueryNames;

				// Value source order: a calculated control wins over a static value, which wins
				// over a list query, web service, SQL query and web post in that order; with none
				// of them set the value comes from the user. Only the first matching source is
				// loaded.
				if (Control.IsCalculated)
				{
					txt_CalculationFormula.Text = Control.CalculationFormula ?? "";
					chk_CalculateForNewItemsOnly.IsChecked = Control.CalculateForNewItemsOnly;
					chk_ValueFromFormula.IsChecked = true;
				}
				else if (!String.IsNullOrEmpty(Control.Value))
				{
					txt_StaticValue.Text = Control.Value;
					chk_ValueIsStatic.IsChecked = true;
				}
				else if (!String.IsNullOrEmpty(Control.Detail_ListQueryName))
				{
					cmb_ValueListQuery.SelectedItem = Control.Detail_ListQueryName;
					txt_ValueListQueryField.Text = Control.Value_ListQueryField ?? "";
					chk_ValueFromListQuery.IsChecked = true;
				}
				else if (!String.IsNullOrEmpty(Control.Value_WebServiceName))
				{
					cmb_ValueWebService.SelectedItem = Control.Value_WebServiceName;
					txt_ValueWebServiceField.Text = Control.Value_WebServiceField ?? "";
					chk_ValueFromWebService.IsChecked = true;
				}
				else if (!String.IsNullOrEmpty(Control.Value_SQLQuery))
				{
					cmb_ValueSQLQuery.SelectedItem = Control.Value_SQLQuery;
					txt_ValueSQLQueryField.Text = Control.Value_SQLQueryField ?? "";
					chk_ValueFromSQLQuery.IsChecked = true;
				}
				else if (!String.IsNullOrEmpty(Control.Value_PostUrl))
				{
					txt_WebPostUrl.Text = Control.Value_PostUrl ?? "";
					chk_ValueFromWebPost.IsChecked = true;
				}
				else
				{
					chk_ValueFromUser.IsChecked = true;
				}
				// Called directly to show the panel of the checked value source and bold its
				// option, since no Checked event fires if the option was already checked.
				chk_ValueFromUser_Checked(null, null);

				// One stored Lookup_PreloadData flag feeds the preload box of every lookup source;
				// ApplyChanges later reads back only the box of the selected source.
				chk_LookupAllowUserDefinedChoice.IsChecked = Control.Lookup_AllowUserDefinedChoice;
				chk_Lookup_PreloadData.IsChecked = Control.Lookup_PreloadData;
				chk_Lookup_PreloadUsers.IsChecked = Control.Lookup_PreloadData;
				chk_LookupStaticValues_PreloadData.IsChecked = Control.Lookup_PreloadData;
				chk_LookupListQuery_PreloadData.IsChecked = Control.Lookup_PreloadData;
				chk_LookupWS_PreloadData.IsChecked = Control.Lookup_PreloadData;
				chk_LookupSQLQuery_PreloadData.IsChecked = Control.Lookup_PreloadData;

				//Lookup Data Source
				cmb_LookupListQuery.ItemsSource = queryNames;
				cmb_LookupSQLQuery.ItemsSource = sqlqueryNames;
				cmb_LookupWebService.ItemsSource = webservicenames;

				// Fills the fields of the stored lookup source, testing static values first, then
				// SQL query, metadata, BDC, web service, list query, people picker types and
				// finally list id.
				if (!String.IsNullOrEmpty(Control.Lookup_StaticValuesDefinition))
				{
					rd_LookupStatic.IsChecked = true;
				}
				else if (!String.IsNullOrEmpty(Control.Lookup_SQLQuery))
				{
					rd_LookupSqlQuery.IsChecked = true;
					cmb_LookupSQLQuery.SelectedItem = Control.Lookup_SQLQuery;
					txt_SQLDisplayField.Text = Control.Lookup_DisplayFieldName ?? "";
					txt_SQLValueField.Text = Control.Lookup_ValueFieldName ?? "";
				}
				else if (!String.IsNullOrEmpty(Control.TermSetId) || Control.IsTaxonomyKeyword)
				{
					rd_LookupMetadata.IsChecked = true;
					txt_TermSet.Text = Control.TermSetId ?? "";
					txt_MetadataAnchorID.Text = Control.AnchorId ?? "";
					chk_MetadataTaxonomyKeyword.IsChecked = Control.IsTaxonomyKeyword;
					chk_TermsForTagging.IsChecked = Control.TermsForTagging;
					chk_TermsForTagging.IsEnabled = true;
					// When the bound column itself carries a term set or taxonomy keyword, those
					// settings follow the column and are shown read-only; otherwise the user may
					// edit them.
					if (Control.ListProperty != null && (Control.ListProperty.IsTaxonomyKeyword ||
						!String.IsNullOrEmpty(Control.ListProperty.TermSetId)))
					{
						txt_MetadataAnchorID.IsReadOnly = true;
						txt_TermSet.IsReadOnly = true;
						chk_MetadataTaxonomyKeyword.IsEnabled = false;
					}
					else
					{
						txt_MetadataAnchorID.IsReadOnly = false;
						txt_TermSet.IsReadOnly = false;
						chk_MetadataTaxonomyKeyword.IsEnabled = true;
					}
				}
				else if (!String.IsNullOrEmpty(Control.BDCEntityName))
				{
					rd_LookupBDCData.IsChecked = true;
					
					txt_BDCApplication.Text = Control.BDCInstance ?? "";
					txt_BDCEntity.Text = Control.BDCEntityName ?? "";
					txt_BDCNamespace.Text = Control.BDCEntityNamespace ?? "";
					txt_BDCDisplayField.Text = Control.BDCFieldName ?? "";
					txt_BDCValueField.Text = Control.Lookup_ValueFieldName ?? "";
					if (Control.ListProperty != null && Control.ListProperty.BDCField != null)
					{
						// The Column itself is bound to a BDC.
						txt_BDCApplication.IsEnabled = false;
						txt_BDCEntity.IsEnabled = false;
						txt_BDCNamespace.IsEnabled = false;
						txt_BDCDisplayField.IsEnabled = false;
						txt_BDCValueField.IsEnabled = false;
					}
					else
					{
						// The BDC boxes stay editable when the source is defined only by the
						// control's own settings.
						txt_BDCApplication.IsEnabled = true;
						txt_BDCEntity.IsEnabled = true;
						txt_BDCNamespace.IsEnabled = true;
						txt_BDCDisplayField.IsEnabled = true;
						txt_BDCValueField.IsEnabled = true;
					}
				}
				else if (!String.IsNullOrEmpty(Control.Lookup_WebService))
				{
					rd_LookupWebService.IsChecked = true;
					cmb_LookupWebService.SelectedItem = Control.Lookup_WebService;
					txt_WSDisplayField.Text = Control.Lookup_DisplayFieldName ?? "";
					txt_WSValueField.Text = Control.Lookup_ValueFieldName ?? "";
				}
				else if (!String.IsNullOrEmpty(Control.Lookup_ListQuery))
				{
					rd_LookupListQuery.IsChecked = true;
					cmb_LookupListQuery.SelectedItem = Control.Lookup_ListQuery;
					txt_ListQueryDisplayField.Text = Control.Lookup_DisplayFieldName ?? "";
					txt_ListQueryValueField.Text = Control.Lookup_ValueFieldName ?? "";
				}
				else if (((Control.ControlType.ToLower(Localizer.CI_US) == "PeoplePicker".ToLower(Localizer.CI_US))) ||
							Control.ControlType.ToLower(Localizer.CI_US) == "MultiPeoplePicker".ToLower(Localizer.CI_US) ||
							Control.ControlType.ToLower(Localizer.CI_US) == "PeopleComboBox".ToLower(Localizer.CI_US))
				{
					// People picker types select the users-or-groups source even with no stored
					// lookup fields; the type compare lowercases both sides with the US culture,
					// so 'peoplepicker' matches as well.
					rd_LookupUsersOrGroups.IsChecked = true;
				}
				else if (!String.IsNullOrEmpty(Control.Lookup_ListId))
				{
					rd_LookupList.IsChecked = true;
				}

				// CheckLookupOptions resets the radios, enables those allowed for the selected
				// control type and checks a source again from the stored properties in its own
				// order, so its choice is the one that stands; rd_Lookup_Checked then shows the
				// matching panel and CheckPeopleControls enables or clears the group box.
				CheckLookupOptions();
				rd_Lookup_Checked(null, null);
				CheckPeopleControls();

				// LoadLists starts an asynchronous load and raises the counter itself before this
				// decrement, so updates stay suspended until its callback has run. Example: Init
				// takes the counter to 1, LoadLists to 2, this line to 1 and the callback to 0.
				LoadLists();
				ServicesRunning -= 1;
			}
			else
			{
				ServicesRunning -= 1;
			}
			// Runs in both branches so the lookup panels match the radio state after Init.
			rd_Lookup_Checked(null, null);
		}


		#region apply changes
		/// <summary>
		/// Retrieves the values from all the controls in the editor and applies them to the ControDef instance.
		/// </summary>
		public bool ApplyChanges()
		{
			// Nothing is written when there is no control or no type is selected; the caller gets
			// false.
			if (Control == null)
				return false;
			if (cmb_ControlType.SelectedItem == null)
				return false;


			// Writes happen under a lock on the control object, so they are serialised with any
			// other code that locks the same instance.
			lock (Control)
			{
				//
				// General Properties
				//
				Control.Name = txt_Name.Text;
				Control.ControlType = cmb_ControlType.SelectedItem.ToString();

				// Binding mode is read as an else-if chain: unbound clears target, label and
				// default; bound keeps the default value; label mode stores the selected field as
				// LabelForControl. If none is checked these three properties are left as they
				// were.
				if (chk_ControlIsUnBound.IsChecked.Value)
				{
					Control.TargetFieldName = "";
					Control.LabelForControl = "";
					Control.DefaultValue = "";
				}
				else if (chk_ControlIsBound.IsChecked.Value)
				{
					Control.TargetFieldName = (string)cmb_BoundField.SelectedItem;
					Control.LabelForControl = "";
					Control.DefaultValue = txt_DefaultValue.Text;
				}
				else if (chk_ControlIsLabel.IsChecked.Value)
				{
					Control.TargetFieldName = "";
					Control.LabelForControl = (string)cmb_BoundField.SelectedItem;
					Control.DefaultValue = "";
				}

				// Alignments are saved as the selected strings; a missing selection gives null.
				Control.HAlignment = cmb_HAlignment.SelectedItem as string;
				Control.VAlignment = cmb_VAlignment.SelectedItem as string;
				Control.FontBold = chk_FontBold.IsChecked.Value;
				Control.FontItalics = chk_FontItalics.IsChecked.Value;
				Control.TextMultiLine = chk_TextMultiLine.IsChecked.Value;
				// Width, height and margin are parsed with US conventions, with 0 passed as the
				// value for text that doesn't parse, e.g. 'abc' in the width box saves 0.
				Control.Width = Utils.ConvertUSInt(txt_Width.Text, 0);
				Control.Height = Utils.ConvertUSInt(txt_Height.Text, 0);
				Control.FontSize = Utils.ConvertUSDoubleNullable(txt_FontSize.Text);
				// Font size is capped at 50: '72' saves 50, '12' saves 12, and an empty box gives
				// null, which the comparison leaves alone because a lifted comparison with null is
				// false.
				if (Control.FontSize > 50 && Control.FontSize != null) Control.FontSize = 50;
				Control.Margin = Utils.ConvertUSInt(txt_Margin.Text, 0);

				Control.IsEnabled = chk_IsEnabled.IsChecked.Value;
				Control.IsEnabledOnEdit = chk_IsEnabledOnEdit.IsChecked.Value;
				Control.IsRequired = chk_IsRequired.IsChecked.Value;

				//
				// Lookup properties
				//
				Control.Lookup_AllowUserDefinedChoice = false;
				Control.Lookup_ConstraintQueryType = "";
				Control.Lookup_ConstraintSourceFieldName = "";
				Control.Lookup_ConstraintTargetFieldName = "";
				Control.Lookup_Criteria = null;
				Control.Lookup_DisplayFieldName = "";
				Control.Lookup_Entity = "";
				Control.Lookup_ListId = "";
				Control.Lookup_ListQuery = "";
				Control.Lookup_PreloadData = false;
				Control.Lookup_SQLQuery = "";
				Control.Lookup_WebService = "";
				Control.Lookup_StaticValuesDefinition = "";
				Control.Lookup_Url = "";
				Control.Lookup_ValueFieldName = "";
				Control.Lookup_ViewId = "";
				Control.People_AllowPeopleSelectionOnly = false;
				Control.People_SpecificGroupToSelectFrom = "";
				Control.People_FieldToShow = "";
				if (!rd_LookupNone.IsChecked.Value)
				{
					if (rd_LookupList.IsChecked.Value)
					{
						// '-' in the constraint combos means no field and is saved as an empty
						// string.
						var constraintSourceFieldName = Utils.GetComboValue(cmb_LookupConstraintSourceFieldName) ?? "";
						if (constraintSourceFieldName == "-") constraintSourceFieldName = "";
						Control.Lookup_ConstraintSourceFieldName = constraintSourceFieldName;

						var constraintTargetFieldName = Utils.GetComboValue(cmb_LookupConstraintTargetFieldName) ?? "";
						if (constraintTargetFieldName == "-") constraintTargetFieldName = "";
						Control.Lookup_ConstraintTargetFieldName = constraintTargetFieldName;
						Control.Lookup_ConstraintQueryType = Utils.GetComboValue(cmb_LookupQueryType);
						if (Control.Lookup_ConstraintQueryType == "-")
							Control.Lookup_ConstraintQueryType = "";
						Control.Lookup_DisplayFieldName = Utils.GetComboValue(cmb_LookupDisplayFieldName);
						Control.Lookup_ValueFieldName = Utils.GetComboValue(cmb_LookupValueFieldName);

						Control.Lookup_Entity = txt_LookupEntity.Text;
						Control.Lookup_ListId = "";
						if (cmb_LookupListId.SelectedItem != null)
						{
							// App.SaveListTitles decides whether the title or the id of the
							// selected list is stored as Lookup_ListId.
							if (App.SaveListTitles)
							{
								Control.Lookup_ListId = (cmb_LookupListId.SelectedItem as ComboItem).Name;
							}
							else
							{
								Control.Lookup_ListId = (cmb_LookupListId.SelectedItem as ComboItem).Id;
							}
						}

						Control.Lookup_Url = txt_LookupUrl.Text;
						Control.Lookup_ViewId = Utils.GetComboValue(cmb_LookupViewId);
						// The criteria text is parsed back by the control itself; Init displayed
						// it through LookupCriteriaAsString.
						Control.SetLookupCriteriaFromString(txt_LookupCriteria.Text);

						Control.Lookup_PreloadData = chk_Lookup_PreloadData.IsChecked.Value;
					}
					else if (rd_LookupStatic.IsChecked.Value)
					{
						Control.Lookup_StaticValuesDefinition = txt_LookupStaticValues.Text;
						Control.Lookup_AllowUserDefinedChoice = chk_LookupAllowUserDefinedChoice.IsChecked.Value;
						Control.Lookup_PreloadData = chk_LookupStaticValues_PreloadData.IsChecked.Value;
					}
					else if (rd_LookupSqlQuery.IsChecked.Value)
					{
						// For SQL query, web service and list query sources the name stays empty
						// when nothing is selected, and display and value field names come from
						// free-text boxes rather than combos.
						Control.Lookup_SQLQuery = "";
						if (cmb_LookupSQLQuery.SelectedItem != null)
						{
							Control.Lookup_SQLQuery = cmb_LookupSQLQuery.SelectedItem.ToString();
						}
						Control.Lookup_ValueFieldName = txt_SQLValueField.Text;
						Control.Lookup_DisplayFieldName = txt_SQLDisplayField.Text;
						Control.Lookup_PreloadData = chk_LookupSQLQuery_PreloadData.IsChecked.Value;
					}
					else if (rd_LookupMetadata.IsChecked.Value)
					{
						// Metadata lookups store 'ID' as value field and 'Name' as display field
						// regardless of any other input.
						Control.TermSetId = txt_TermSet.Text;
						Control.AnchorId = txt_MetadataAnchorID.Text;
						Control.IsTaxonomyKeyword = chk_MetadataTaxonomyKeyword.IsChecked.Value;
						Control.TermsForTagging = chk_TermsForTagging.IsChecked.Value;
						Control.Lookup_ValueFieldName = "ID";
						Control.Lookup_DisplayFieldName = "Name";
					}
					else if (rd_LookupBDCData.IsChecked.Value)
					{
						Control.BDCInstance = txt_BDCApplication.Text;
						Control.BDCFieldName = txt_BDCDisplayField.Text;
						Control.BDCEntityName = txt_BDCEntity.Text;
						Control.BDCEntityNamespace = txt_BDCNamespace.Text;
						Control.Lookup_DisplayFieldName = txt_BDCDisplayField.Text;
						Control.Lookup_ValueFieldName = txt_BDCValueField.Text;
					}
					else if (rd_LookupWebService.IsChecked.Value)
					{
						Control.Lookup_WebService = "";
						if (cmb_LookupWebService.SelectedItem != null)
						{
							Control.Lookup_WebService = cmb_LookupWebService.SelectedItem.ToString();
						}
						Control.Lookup_ValueFieldName = txt_WSValueField.Text;
						Control.Lookup_DisplayFieldName = txt_WSDisplayField.Text;
						Control.Lookup_PreloadData = chk_LookupWS_PreloadData.IsChecked.Value;

					}
					else if (rd_LookupListQuery.IsChecked.Value)
					{
						Control.Lookup_ListQuery = "";
						if (cmb_LookupListQuery.SelectedItem != null)
						{
							Control.Lookup_ListQuery = cmb_LookupListQuery.SelectedItem.ToString();
						}
						Control.Lookup_ValueFieldName = txt_ListQueryValueField.Text;
						Control.Lookup_DisplayFieldName = txt_ListQueryDisplayField.Text;
						Control.Lookup_PreloadData = chk_LookupListQuery_PreloadData.IsChecked.Value;
					}
					else if (rd_LookupUsersOrGroups.IsChecked.Value)
					{
						Control.People_AllowPeopleSelectionOnly = chk_People_AllowPeopleSelectionOnly.IsChecked.Value;
						Control.People_SpecificGroupToSelectFrom = txt_People_SpecificGroupToSelectFrom.Text;
						Control.People_FieldToShow = txt_People_FieldToShow.Text;
						// People pickers store their own preload box, not the one of the list
						// source.
						Control.Lookup_PreloadData = chk_Lookup_PreloadUsers.IsChecked.Value;
					}
				}

				//
				// Colors
				//
				Control.ForeColor = Utils.GetColorString(txt_ForeColor.SelectedColor);
				Control.BackColor = Utils.GetColorString(txt_BackColor.SelectedColor);
				Control.CellBackColor = Utils.GetColorString(txt_CellBackColor.SelectedColor);

				Control.EnabledFormula = txt_EnabledFormula.Text;
				Control.VisibilityFormula = txt_VisibilityFormula.Text;
				Control.ValueChangeScript = txt_ValueChangeScript.Text;

				// The extra-property tree filled by FixExtraConfiguration is serialised back into
				// ExtraConfiguration.
				Control.ExtraConfiguration = ExtraTree.PropTree.Properties.Serialize(true);
				// As with lookups, every value-source property is cleared first and then only the
				// checked source writes its own.
				Control.Value = "";
				Control.CalculationFormula = "";
				Control.CalculateForNewItemsOnly = false;
				Control.IsCalculated = false;
				Control.Value_PostUrl = "";
				Control.Value_WebServiceName = "";
				Control.Value_SQLQuery = "";
				Control.Detail_ListQueryName = "";
				if (chk_ValueIsStatic.IsChecked.Value)
				{
					Control.Value = txt_StaticValue.Text;
				}
				else if (chk_ValueFromUser.IsChecked.Value)
				{
					// Only use the Target FieldName ... nothing to do here
				}
				else if (chk_ValueFromFormula.IsChecked.Value)
				{
					Control.CalculationFormula = txt_CalculationFormula.Text;
					Control.CalculateForNewItemsOnly = chk_CalculateForNewItemsOnly.IsChecked.Value;
					Control.IsCalculated = true;
				}
				else if (chk_ValueFromListQuery.IsChecked.Value)
				{
					Control.Detail_ListQueryName = Utils.GetComboValue(cmb_ValueListQuery);
					Control.Value_ListQueryField = txt_ValueListQueryField.Text;

					// A list query, web service or SQL query source with no selected name, or a
					// web post with no url, switches to the Value tab, shows an error and returns
					// false; properties assigned before this point, including the cleared value
					// fields, remain on the control.
					if (String.IsNullOrEmpty(Control.Detail_ListQueryName))
					{
						tab_Main.SelectedItem = tab_Value;
						DialogWindow.ShowErrorMessageBox("You must select a List Query", "", Localizer.Instance.GetTranslation("Generic_Error"), false);
						return false;
					}
				}
				else if (chk_ValueFromWebService.IsChecked.Value)
				{
					Control.Value_WebServiceName = Utils.GetComboValue(cmb_ValueWebService);
					Control.Value_WebServiceField = txt_ValueWebServiceField.Text;

					if (String.IsNullOrEmpty(Control.Value_WebServiceName))
					{
						tab_Main.SelectedItem = tab_Value;
						DialogWindow.ShowErrorMessageBox("You must select a Web Service", "", Localizer.Instance.GetTranslation("Generic_Error"), false);
						return false;
					}
				}
				else if (chk_ValueFromSQLQuery.IsChecked.Value)
				{
					Control.Value_SQLQuery = Utils.GetComboValue(cmb_ValueSQLQuery);
					Control.Value_SQLQueryField = txt_ValueSQLQueryField.Text;

					if (String.IsNullOrEmpty(Control.Value_SQLQuery))
					{
						tab_Main.SelectedItem = tab_Value;
						DialogWindow.ShowErrorMessageBox("You must select a SQL Query", "", Localizer.Instance.GetTranslation("Generic_Error"), false);
						return false;
					}
				}
				else if (chk_ValueFromWebPost.IsChecked.Value)
				{
					Control.Value_PostUrl = txt_WebPostUrl.Text;
					if (String.IsNullOrEmpty(txt_WebPostUrl.Text))
					{
						tab_Main.SelectedItem = tab_Value;
						DialogWindow.ShowErrorMessageBox("You must select a Web Request Url", "", Localizer.Instance.GetTranslation("Generic_Error"), false);
						return false;
					}
				}
			}

			// Reached once every section has been written.
			return true;
		}
		#endregion

		#region Lookup Methods
		/// <summary>
		/// Load the Lookup Lists from the url provided by LookupUrl
		/// </summary>
		void LoadLists()
		{
			// Every combo that depends on the list is emptied first, so a changed or cleared url
			// never leaves choices from the previous site.
			cmb_LookupListId.ItemsSource = null;
			cmb_LookupViewId.ItemsSource = null;
			cmb_LookupConstraintSourceFieldName.ItemsSource = null;
			cmb_LookupConstraintTargetFieldName.ItemsSource = null;
			cmb_LookupDisplayFieldName.ItemsSource = null;
			cmb_LookupValueFieldName.ItemsSource = null;
			txt_LookupEntity.Text = "";

			// An empty url loads nothing and leaves the counter unchanged.
			if (String.IsNullOrEmpty(txt_LookupUrl.Text))
				return;

			ListInfoLoader loader = new ListInfoLoader();

			// The completion handler runs when the loader reports back; its error path and its
			// success path each decrement the counter once, matching the increment made before the
			// request.
			loader.ListCollectionLoadingCompleted += (s, e) =>
			{
				if (e.Error != null)
				{
					ServicesRunning -= 1;
					DialogWindow.ShowErrorMessageBox(e.Error.Message, "", "Error Occurred", false);
					return;
				}

				List<ComboItem> comboData = new List<ComboItem>();
				foreach (WSListInfo.List l in e.Lists)
				{
					// Each list becomes a ComboItem holding its id and title; only the title is
					// displayed.
					comboData.Add(new ComboItem() { Id = l.ID, Name = l.Title });
				}

				cmb_LookupListId.DisplayMemberPath = "Name";
				cmb_LookupListId.ItemsSource = comboData;
				if (Control != null)
				{
					// Reselects the stored Lookup_ListId among the loaded lists; the resulting
					// selection change runs LoadSelectedList for views and fields.
					Utils.SetComboValue(cmb_LookupListId, Control.Lookup_ListId, true, true);
				}

				ServicesRunning -= 1;
			};
			// Raised before the request so the editor is suspended and the busy indicator shows
			// while the load is in flight.
			ServicesRunning += 1;
			string url = txt_LookupUrl.Text;
			// The placeholder '{url}', in any letter case, means the url of the template's own
			// list.
			if (url.ToLower(Localizer.CI_US) == "{url}")
			{
				url = FormTemplate.MossList.Url;
			}
			loader.LoadLists(url);
		}

		/// <summary>
		/// Load the selected views and fields
		/// </summary>
		void LoadSelectedList()
		{
			// With no list selected, SelectedList and the view and field combos are cleared and no
			// request is made.
			if (cmb_LookupListId.SelectedItem == null)
			{
				SelectedList = null;
				cmb_LookupViewId.ItemsSource = null;
				cmb_LookupValueFieldName.ItemsSource = null;
				cmb_LookupDisplayFieldName.ItemsSource = null;
				cmb_LookupConstraintSourceFieldName.ItemsSource = null;
				cmb_LookupConstraintTargetFieldName.ItemsSource = null;
				txt_LookupEntity.Text = "";

				return;
			}

			var item = cmb_LookupListId.SelectedItem as ComboItem;
			var loader = new ListInfoLoader();

			// On error the message is shown and the counter released; on success the list is kept
			// in SelectedList and its views and fields fill the combos.
			loader.ListInfoLoadingCompleted += (s, e) =>
			{
				if (e.Error != null)
				{
					ServicesRunning -= 1;
					DialogWindow.ShowErrorMessageBox(e.Error.Message, "", Localizer.Instance.GetTranslation("Generic_Error"), false);
					return;
				}
				SelectedList = e.List;

				//
				// Views
				//
				var viewItems = new List<ComboItem>();
				// The first view item, '-' with an empty id, stands for no view; it is selected
				// when the stored view id matches none of the loaded views.
				viewItems.Add(new ComboItem() { Id = "", Name = "-" });
				foreach (WSListInfo.ListView v in SelectedList.Views)
				{
					viewItems.Add(new ComboItem() { Id = v.ID, Name = v.Name });
				}

				cmb_LookupViewId.DisplayMemberPath = "Name";
				cmb_LookupViewId.ItemsSource = viewItems;
				if (Control != null)
				{
					Utils.SetComboValue(cmb_LookupViewId, Control.Lookup_ViewId, true, true);
				}
				if (cmb_LookupViewId.SelectedItem == null)
				{
					cmb_LookupViewId.SelectedIndex = 0;
				}

				//
				// Source Fields
				//
				List<string> fieldNames = new List<string>();
				// Constraint source fields are the template's own field names, not the lookup
				// list's.
				fieldNames.Add("-");
				fieldNames.AddRange(FormTemplate.GetFieldNames());
				fieldNames.Sort();
				cmb_LookupConstraintSourceFieldName.ItemsSource = fieldNames;
				if (Control != null)
					Utils.SetComboValue(cmb_LookupConstraintSourceFieldName, Control.Lookup_ConstraintSourceFieldName, true);
				if (cmb_LookupConstraintSourceFieldName.SelectedItem == null)
				{
					cmb_LookupConstraintSourceFieldName.SelectedItem = "-";
				}

				//
				// Target Fields
				//
				txt_LookupEntity.Text = SelectedList.Title;
				// Target, display and value combos all receive this one sorted list of the lookup
				// list's field names with '-' added.
				List<string> targetFieldNames = new List<string>();
				targetFieldNames.Add("-");
				foreach (WSListInfo.Field field in SelectedList.Fields)
				{
					targetFieldNames.Add(field.Name);
				}
				targetFieldNames.Sort();

				cmb_LookupConstraintTargetFieldName.ItemsSource = targetFieldNames;
				if (Control != null)
					Utils.SetComboValue(cmb_LookupConstraintTargetFieldName, Control.Lookup_ConstraintTargetFieldName, true);

				if (cmb_LookupConstraintTargetFieldName.SelectedItem == null)
				{
					cmb_LookupConstraintTargetFieldName.SelectedIndex = 0;
				}

				//
				// Display Fields
				//
				cmb_LookupDisplayFieldName.ItemsSource = targetFieldNames;
				if (Control != null)
					Utils.SetComboValue(cmb_LookupDisplayFieldName, Control.Lookup_DisplayFieldName, true);
				if (cmb_LookupDisplayFieldName.SelectedItem == null)
				{
					cmb_LookupDisplayFieldName.SelectedIndex = 0;
				}

				//
				// Value Fields
				//
				cmb_LookupValueFieldName.ItemsSource = targetFieldNames;
				if (Control != null)
					Utils.SetComboValue(cmb_LookupValueFieldName, Control.Lookup_ValueFieldName, true);
				if (cmb_LookupValueFieldName.SelectedItem == null)
				{
					cmb_LookupValueFieldName.SelectedIndex = 0;
				}
				// Released last, after all selections are made, so Combo_Changed ignores the
				// restored constraint target instead of changing the query type.
				ServicesRunning -= 1;
			};

			ServicesRunning += 1;
			string url = txt_LookupUrl.Text;
			if (url.ToLower(Localizer.CI_US) == "{url}")
			{
				url = FormTemplate.MossList.Url;
			}
			loader.LoadListInfo(url, item.Id);
		}
		#endregion


		#region event handlers
		private void txt_LookupUrl_LostFocus(object sender, System.Windows.RoutedEventArgs e)
		{
			// Reloads only when the text differs from what it was on focus, so tabbing through the
			// box doesn't start a new request.
			if (txt_LookupUrl.Text != prevLookupUrl)
			{
				LoadLists();
			}
			prevLookupUrl = txt_LookupUrl.Text;
		}

		void txt_LookupUrl_GotFocus(object sender, System.Windows.RoutedEventArgs e)
		{
			prevLookupUrl = txt_LookupUrl.Text;
		}

		private void cmb_LookupListId_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
		{
			// Each list selection, by the user or by restoring the stored list, loads that list's
			// views and fields; this handler is not gated by SuspendUpdates.
			LoadSelectedList();
		}

		private void Text_Changed(object sender, System.Windows.Controls.TextChangedEventArgs e)
		{
		}

		private void Combo_Changed(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
		{
			// Ignored while loading or filling, so programmatic selections don't cascade.
			if (SuspendUpdates)
				return;

			//
			// Lookup Query
			//
			if (sender == cmb_LookupConstraintTargetFieldName)
			{
				// Clearing the constraint target (index 0 or no selection) resets the query type
				// to '-'; choosing a target while the type is '-' or unset switches it to index 2,
				// 'Lookup'. An already chosen 'Text' is kept.
				if (cmb_LookupConstraintTargetFieldName.SelectedIndex <= 0)
				{
					cmb_LookupQueryType.SelectedIndex = 0;
				}
				else if (cmb_LookupQueryType.SelectedIndex <= 0)
				{
					cmb_LookupQueryType.SelectedIndex = 2;
				}
			}
			//
			// Control Type
			//
			if (sender == cmb_ControlType)
			{
				// A type change reapplies the multi-line and free-choice rules used in Init,
				// rebuilds the extra-property tree for the new type and resets the lookup options.
				string controlType = Utils.GetComboValue(cmb_ControlType);

				if (controlType == "TextBox")
				{
					chk_TextMultiLine.IsEnabled = true;
				}
				else
				{
					chk_TextMultiLine.IsEnabled = false;
					chk_TextMultiLine.IsChecked = false;
				}
				chk_LookupAllowUserDefinedChoice.Visibility = (controlType == "FillInChoiceCombo" ||
																controlType == "MultiChoiceCheckboxes" ||
																controlType == "MultiRadioButtons")
																? Visibility.Visible : Visibility.Collapsed;

				lbl_LookupAllowUserDefinedChoice.Visibility = chk_LookupAllowUserDefinedChoice.Visibility;

				FixExtraConfiguration();

				CheckLookupOptions();
			}
		}
		#endregion

		/// <summary>
		/// Decides which lookup sources the selected control type allows and which one is checked,
		/// starting from 'None' as the only enabled and checked option. Control must be set,
		/// because the stored sources are read from it.
		/// </summary>
		void CheckLookupOptions()
		{
			string controlType = Utils.GetComboValue(cmb_ControlType);
			rd_LookupNone.IsEnabled = true;
			rd_LookupUsersOrGroups.IsEnabled = false;
			rd_LookupList.IsEnabled = false;
			rd_LookupListQuery.IsEnabled = false;
			rd_LookupSqlQuery.IsEnabled = false;
			rd_LookupWebService.IsEnabled = false;
			rd_LookupStatic.IsEnabled = false;
			rd_LookupBDCData.IsEnabled = false;
			rd_LookupMetadata.IsEnabled = false;

			rd_LookupNone.IsChecked = true;

			// An unknown type leaves only 'None' enabled and checked, and returns before the
			// panels are refreshed.
			GenericControl gc = ToolboxLoader.GetControlType(controlType);
			if (gc == null)
				return;

			// Lookup types may use every source except users or groups.
			if (gc.IsLookup)
			{
				rd_LookupList.IsEnabled = true;
				rd_LookupListQuery.IsEnabled = true;
				rd_LookupSqlQuery.IsEnabled = true;
				rd_LookupWebService.IsEnabled = true;
				rd_LookupStatic.IsEnabled = true;
				rd_LookupBDCData.IsEnabled = true;
				rd_LookupMetadata.IsEnabled = true;
			}

			// People pickers get the users-or-groups source checked and can't choose 'None'.
			if (gc.IsPeoplePicker)
			{
				rd_LookupUsersOrGroups.IsEnabled = true;
				rd_LookupNone.IsEnabled = false;
				rd_LookupUsersOrGroups.IsChecked = true;
			}

			// The stored source is then rechecked in this order: static values, SQL query, web
			// service, list query, list id, BDC, metadata. A radio is checked even when the type
			// has left it disabled.
			if (!String.IsNullOrEmpty(Control.Lookup_StaticValuesDefinition))
			{
				rd_LookupStatic.IsChecked = true;

				//
				// If the underlying list column has static choices then the properties for the control are read only
				//
				if (Control.ListProperty != null && Control.ListProperty.Choices != null && Control.ListProperty.Choices.Length > 0)
				{
					// All nine radios are disabled, leaving static values checked with no way to
					// pick another source.
					rd_LookupUsersOrGroups.IsEnabled = false;
					rd_LookupList.IsEnabled = false;
					rd_LookupListQuery.IsEnabled = false;
					rd_LookupNone.IsEnabled = false;
					rd_LookupSqlQuery.IsEnabled = false;
					rd_LookupWebService.IsEnabled = false;
					rd_LookupStatic.IsEnabled = false;
					rd_LookupBDCData.IsEnabled = false;
					rd_LookupMetadata.IsEnabled = false;
				}
			}
			else if (!String.IsNullOrEmpty(Control.Lookup_SQLQuery))
			{
				rd_LookupSqlQuery.IsChecked = true;
			}
			else if (!String.IsNullOrEmpty(Control.Lookup_WebService))
			{
				rd_LookupWebService.IsChecked = true;
			}
			else if (!String.IsNullOrEmpty(Control.Lookup_ListQuery))
			{
				rd_LookupListQuery.IsChecked = true;
			}
			else if (!String.IsNullOrEmpty(Control.Lookup_ListId))
			{
				rd_LookupList.IsChecked = true;
			}
			else if (!String.IsNullOrEmpty(Control.BDCEntityName))
			{
				rd_LookupBDCData.IsChecked = true;
			}
			else if (!String.IsNullOrEmpty(Control.TermSetId) || Control.IsTaxonomyKeyword)
			{
				rd_LookupMetadata.IsChecked = true;
			}

			// Shows the panel of whichever source ended up checked.
			rd_Lookup_Checked(null, null);
		}

		/// <summary>
		/// Event handler called for check boxes on the form
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void Checkbox_Changed(object sender, System.Windows.RoutedEventArgs e)
		{
			// Only the people-selection option has a reaction, and only outside of loading or
			// filling.
			if (SuspendUpdates)
				return;
			if (sender == chk_People_AllowPeopleSelectionOnly)
			{
				CheckPeopleControls();
			}
		}

		void CheckPeopleControls()
		{
			// Turning off people-only selection clears the group text and disables the box and the
			// group picker; turning it on enables them again. Init and Checkbox_Changed both call
			// this.
			if (chk_People_AllowPeopleSelectionOnly.IsChecked.Value == false)
			{
				txt_People_SpecificGroupToSelectFrom.Text = "";
				txt_People_SpecificGroupToSelectFrom.IsEnabled = false;
				bt_SelectGroups.IsEnabled = false;
			}
			else
			{
				txt_People_SpecificGroupToSelectFrom.IsEnabled = true;
				bt_SelectGroups.IsEnabled = true;
			}
		}

		/// <summary>
		/// Event handler called for the ColorChanged event on all the Color Pickers
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		void Color_Changed(object sender, EventArgs e)
		{
		}

		private void EnableControls(bool enable)
		{
		}
		#region context senstive help methods

		private void bt_HelpLookup_Click(object sender, RoutedEventArgs e)
		{
		}


		private void bt_HelpControlDetails_Click(object sender, RoutedEventArgs e)
		{
			// Opens the configured server help page in a separate html window.
			string url = LibrarySettings.ServerHelpUrl;
			Utils.OpenHtmlWindow(url, "Help", "width=800, height=600, scrollbars=yes, resizable=yes");

		}
		private void bt_HelpPostInfo_Click(object sender, RoutedEventArgs e)
		{
		}
		#endregion

		#region Formula & Script Tools
		private void bt_DesignLookupCriteria_Click(object sender, RoutedEventArgs e)
		{
			// The criteria designer offers the lookup list's field names, so LoadSelectedList must
			// have filled the display-field combo first.
			if (cmb_LookupDisplayFieldName.ItemsSource == null)
			{
				DialogWindow.ShowErrorMessageBox("You must select a list first", "", Localizer.Instance.GetTranslation("Generic_Error"), false);
				return;
			}
				
			var fieldNames = cmb_LookupDisplayFieldName.ItemsSource;
			ListQueryCriteriaDesigner criteriaDesigner = new ListQueryCriteriaDesigner();
			criteriaDesigner.FlowDirection = this.FlowDirection;

			criteriaDesigner.Init(txt_LookupCriteria.Text, fieldNames);
			var window = new DialogWindow();
			window.FontFamily = this.FontFamily;
			Size windowSize = new Size(300, 330);
			// Centres the 300 by 330 dialog on the main window, e.g. a 1000 by 700 window puts it
			// at (350, 185).
			Point windowPos = new Point((Application.Current.MainWindow.ActualWidth / 2) - (windowSize.Width / 2), (Application.Current.MainWindow.ActualHeight / 2) - (windowSize.Height / 2));
			window.Init(criteriaDesigner, "Setup Criteria", windowPos, windowSize);

			// OK copies the designed criteria into the text box and refreshes the summary label;
			// Cancel leaves both as they were.
			criteriaDesigner.OKClicked += (s2, e2) =>
			{
				window.Close();
				txt_LookupCriteria.Focus();
				txt_LookupCriteria.Text = criteriaDesigner.CriteriaString;
				FixCriteriaLabel();

			};

			criteriaDesigner.CancelClicked += (s2, e2) =>
			{
				window.Close();
			};
			window.ShowDialog(parent: null);
		}

		private void bt_SetupFormula_Click(object sender, RoutedEventArgs e)
		{
			// The formula designer gets the names of all named controls in the template; controls
			// with an empty name are skipped.
			FormulaDesigner formulaDesigner = new FormulaDesigner();
			formulaDesigner.FlowDirection = this.FlowDirection;

			List<string> controlNames = new List<string>();

			foreach (FormControl control in FormTemplate.Controls)
			{
				if (!String.IsNullOrEmpty(control.Name))
					controlNames.Add(control.Name);
			}
			formulaDesigner.Init(txt_CalculationFormula.Text, controlNames.ToArray(), FormTemplate);
			var window = new DialogWindow();
			window.FontFamily = this.FontFamily;
			Size windowSize = new Size(300, 330);
			Point windowPos = new Point((Application.Current.MainWindow.ActualWidth / 2) - (windowSize.Width / 2), (Application.Current.MainWindow.ActualHeight / 2) - (windowSize.Height / 2));
			window.Init(formulaDesigner, "Setup Calculation Formula", windowPos, windowSize);

			// Only OK writes the formula back into the text box.
			formulaDesigner.OKClicked += (s2, e2) =>
			{
				window.Close();
				txt_CalculationFormula.Focus();
				txt_CalculationFormula.Text = formulaDesigner.Formula;
			};

			formulaDesigner.CancelClicked += (s2, e2) =>
			{
				window.Close();
			};
			window.ShowDialog(parent: null);
		}

		private void bt_SetupEnabledFormula_Click(object sender, RoutedEventArgs e)
		{
			// Same dialog and control-name list as the calculation formula, writing to the enabled
			// formula box.
			FormulaDesigner formulaDesigner = new FormulaDesigner();
			formulaDesigner.FlowDirection = this.FlowDirection;
			List<string> controlNames = new List<string>();

			foreach (FormControl control in FormTemplate.Controls)
			{
				if (!String.IsNullOrEmpty(control.Name))
					controlNames.Add(control.Name);
			}
			formulaDesigner.Init(txt_EnabledFormula.Text, controlNames.ToArray(), FormTemplate);
			var window = new DialogWindow();
			window.FontFamily = this.FontFamily;
			Size windowSize = new Size(300, 330);
			Point windowPos = new Point((Application.Current.MainWindow.ActualWidth / 2) - (windowSize.Width / 2), (Application.Current.MainWindow.ActualHeight / 2) - (windowSize.Height / 2));
			window.Init(formulaDesigner, "Setup Enabled Formula", windowPos, windowSize);

			formulaDesigner.OKClicked += (s2, e2) =>
			{
				window.Close();
				txt_EnabledFormula.Focus();
				txt_EnabledFormula.Text = formulaDesigner.Formula;
			};

			formulaDesigner.CancelClicked += (s2, e2) =>
			{
				window.Close();
			};
			window.ShowDialog(parent: null);
		}

		private void bt_SetupVisibilityFormula_Click(object sender, RoutedEventArgs e)
		{
			// Same dialog and control-name list as the calculation formula, writing to the
			// visibility formula box.
			FormulaDesigner formulaDesigner = new FormulaDesigner();
			formulaDesigner.FlowDirection = this.FlowDirection;
			List<string> controlNames = new List<string>();

			foreach (FormControl control in FormTemplate.Controls)
			{
				if (!String.IsNullOrEmpty(control.Name))
					controlNames.Add(control.Name);
			}
			formulaDesigner.Init(txt_VisibilityFormula.Text, controlNames.ToArray(), FormTemplate);
			var window = new DialogWindow();
			window.FontFamily = this.FontFamily;
			Size windowSize = new Size(300, 330);
			Point windowPos = new Point((Application.Current.MainWindow.ActualWidth / 2) - (windowSize.Width / 2), (Application.Current.MainWindow.ActualHeight / 2) - (windowSize.Height / 2));
			window.Init(formulaDesigner, "Setup Visibility Formula", windowPos, windowSize);

			formulaDesigner.OKClicked += (s2, e2) =>
			{
				window.Close();
				txt_VisibilityFormula.Focus();
				txt_VisibilityFormula.Text = formulaDesigner.Formula;
			};

			formulaDesigner.CancelClicked += (s2, e2) =>
			{
				window.Close();
			};

			window.ShowDialog(parent: null);
		}

		private void bt_HelpValue_Click(object sender, RoutedEventArgs e)
		{
			// Each of these help handlers builds a fixed text and shows it in the message box with
			// a 'Help' title.
			string Message;
			Message = "The Value property must be set for unbound controls (controls with no Target Field).";
			Message += "\n\nThe form applies the value provided during control initialization. ";
			Message += "\n\nSetting this property for bound controls has no actual effect, as the control value is overriden by the value of the undelying list record.";
			Message += "\n\nExamples : ";
			Message += "\n- Add a label cotnrol and set the value property to the a static text.";
			Message += "\n- Add an Image control and set the value to the path of a valid image.";
			Message += "\n\nNote : To set calculated values to unbound controls, use the Advanced tab and the Calculation Formula or the UrlPost/ListQuery/WebService option";

			DialogWindow.ShowErrorMessageBox(Message, "", "Help", false);
		}

		private void bt_HelpDefaultValue_Click(object sender, RoutedEventArgs e)
		{
			string Message;
			Message = "The Default Value property represents the value that must be applied to new records for bound controls (controls with a Target Field).";
			Message += "\n\nThe value can be static or calculated. ";
			Message += "\n\nIn order to apply calculated values, the default value must begin with the '=' sign.";
			Message += "\n\nFor example '=LoginName()' (without the single quotes)\n";
			DialogWindow.ShowErrorMessageBox(Message, "", "Help", false);
		}

		private void bt_HelpLabelFor_Click(object sender, RoutedEventArgs e)
		{
			string Message;
			Message = "The 'Label For' property indicates that the control edited represents the Label for a SharePoint column. ";
			Message += "\n\nThe value is automatically filled by the system during form initialization. ";
			Message += "\n\nThe property is used by the system to identify new controls added to the list after form customization.";
			Message += "\n\n";
			DialogWindow.ShowErrorMessageBox(Message, "", "Help", false);
		}

		private void bt_HelpLookupUrl_Click(object sender, RoutedEventArgs e)
		{
			string Message;
			Message = "Lookup Url, Source List, Source View, etc. apply to controls that are bound to a Lookup column.";
			Message += "\n\nLookup controls like ComboBox, LookupPicker, MultiLookupPicker can take advantage of the Lookup feature of controls.";
			Message += "\n\nDuring form initialization, the system identifies the lookup properties of the undelying column and fills these properties accordingly.";
			Message += "\n\n";
			DialogWindow.ShowErrorMessageBox(Message, "", "Help", false);
		}

		private void bt_HelpStaticValues_Click(object sender, RoutedEventArgs e)
		{
			string Message;
			Message = "Static values property stores a list of choices (concatenated by a semicolon) that should be available from a Combobox, a LookupPicker, a MultiLookupPicker and others.";
			Message += "\n\nThe property should only be set when these choices have not been defined in the underlying SharePoint column.";
			Message += "\n\nIf choices have been defined for the column, the system will use these values automatically.";
			Message += "\n\nFor example users can set a text column to accept values from a predefined list. The way to do this is to change the control type to ComboBox and provide the required values in the Static Values property. i.e. VALUE1;VALUE2;VALUE3";
			DialogWindow.ShowErrorMessageBox(Message, "", "Help", false);
		}

		private void bt_HelpQueryType_Click(object sender, RoutedEventArgs e)
		{
			string Message;
			Message = "The Query Type property should only by set when constraints between controls are defined, for example when the value of a combobox filters the values of another combobox.";
			Message += "\n\nIn that case, the 'Constraint By' property should be set to the list field that should be used to filter the second control.";
			Message += "\n\nThe 'Match To' property should be set to the field of the second list that should be matched for filtering";
			Message += "\n\nThe 'Query Type' property should be either 'Lookup' if the ID of the underlying value should be used to query the second list, or 'Text' if textual filtering should be used.";
			Message += "\n\n";
			DialogWindow.ShowErrorMessageBox(Message, "", "Help", false);
		}

		private void bt_HelpSpecificGroup_Click(object sender, RoutedEventArgs e)
		{
			string Message;
			Message = "The 'Specific Group' property should be set for PeoplePicker controls, and should specify the group name or ID where the lookup should take place.";
			DialogWindow.ShowErrorMessageBox(Message, "", "Help", false);
		}

		private void bt_HelpValueType_Click(object sender, RoutedEventArgs e)
		{
			string Message;
			Message = "Controls can have calculated values depending on formulas, Web Posts, List Queries or Web Service Calls.";
			Message += "\n\nIf 'Url Post' is selected and a valid url is provided in the 'Web Post Url' property, the return value of the post will be aplied to the control value.";
			Message += "\n\nControl values can be included in the url. For example : http://server1/CustomerBalance.aspx?id={c_Customer}.";
			Message += "\n\nIf 'List Query' is selected and a List Query is selected in the 'Detail List Query' property (defined in the LIST Queries section of the designer), the return value of the list query will be aplied to the control value.";
			Message += "\n\nIf the control type is ListDataGrid, then the control will perform the query and display the results in a data grid. In any other case, the value of the first attribute of the first row returned from the query will be applied to the control";
			Message += "\n\nThe 'Web Service' option  allows the users to select a web service call (defined in the WEB Services section of the designer).";
			Message += "\n\nIf the control type is WebServicetDataGrid, then the control will call the web service with the parameters provided and will display the results in a data grid. In any other case, the value of the first attribute of the first record returned from the web service will be applied to the control.";
			Message += "\n\n";
			DialogWindow.ShowErrorMessageBox(Message, "", "Help", false);

		}

		#endregion

		/// <summary>
		/// Shared handler for all value-source options: every panel is hidden and every option set
		/// to normal weight, then the panel of each checked option is shown and its text bolded.
		/// The static option shows the static value box, and 'from user' has no panel.
		/// </summary>
		private void chk_ValueFromUser_Checked(object sender, RoutedEventArgs e)
		{
			grd_ValueFormula.Visibility = Visibility.Collapsed;
			grd_ValueListQuery.Visibility = Visibility.Collapsed;
			grd_ValueWebService.Visibility = Visibility.Collapsed;
			grd_ValueWebPost.Visibility = Visibility.Collapsed;
			grd_ValueSQLQuery.Visibility = Visibility.Collapsed;
			txt_StaticValue.Visibility = Visibility.Collapsed;
			chk_ValueIsStatic.FontWeight = FontWeights.Normal;
			chk_ValueFromUser.FontWeight = FontWeights.Normal;
			chk_ValueFromFormula.FontWeight = FontWeights.Normal;
			chk_ValueFromListQuery.FontWeight = FontWeights.Normal;
			chk_ValueFromWebService.FontWeight = FontWeights.Normal;
			chk_ValueFromSQLQuery.FontWeight = FontWeights.Normal;
			chk_ValueFromWebPost.FontWeight = FontWeights.Normal;
			if (chk_ValueIsStatic.IsChecked.Value)
			{
				txt_StaticValue.Visibility = Visibility.Visible;
				chk_ValueIsStatic.FontWeight = FontWeights.Bold;
			}
			if (chk_ValueFromUser.IsChecked.Value)
			{
				chk_ValueFromUser.FontWeight = FontWeights.Bold;
			}
			if (chk_ValueFromFormula.IsChecked.Value)
			{
				grd_ValueFormula.Visibility = Visibility.Visible;
				chk_ValueFromFormula.FontWeight = FontWeights.Bold;
			}
			if (chk_ValueFromListQuery.IsChecked.Value)
			{
				grd_ValueListQuery.Visibility = Visibility.Visible;
				chk_ValueFromListQuery.FontWeight = FontWeights.Bold;
			}
			if (chk_ValueFromWebService.IsChecked.Value)
			{
				grd_ValueWebService.Visibility = Visibility.Visible;
				chk_ValueFromWebService.FontWeight = FontWeights.Bold;
			}
			if (chk_ValueFromWebPost.IsChecked.Value)
			{
				grd_ValueWebPost.Visibility = Visibility.Visible;
				chk_ValueFromWebPost.FontWeight = FontWeights.Bold;
			}
			if (chk_ValueFromSQLQuery.IsChecked.Value)
			{
				grd_ValueSQLQuery.Visibility = Visibility.Visible;
				chk_ValueFromSQLQuery.FontWeight = FontWeights.Bold;
			}
		}

		private void cmb_BoundField_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			// Only a bound control with a real field (index above 0) gets a list property;
			// otherwise ListProperty is cleared. The field is found by exact name among the
			// template list's fields, giving null when none matches.
			if (!chk_ControlIsBound.IsChecked.Value || cmb_BoundField.SelectedIndex <= 0)
			{
				Control.ListProperty = null;
				return;
			}

			var listProperty = FormTemplate.MossList.Fields.FirstOrDefault(f => f.Name == (string)cmb_BoundField.SelectedItem);
			Control.ListProperty = listProperty;
		}

		private void chk_ControlIsUnBound_Checked(object sender, RoutedEventArgs e)
		{
			// The field combo is shown for bound and label modes and hidden for unbound.
			stack_BoundField.Visibility = (!chk_ControlIsBound.IsChecked.Value && !chk_ControlIsLabel.IsChecked.Value) ? Visibility.Collapsed : Visibility.Visible;
			// Label mode forces the 'Label' control type; the other modes reselect the control's
			// stored type, so switching modes resets the combo to that type.
			if (chk_ControlIsLabel.IsChecked.Value)
			{
				cmb_ControlType.SelectedItem = "Label";
			}
			else
			{
				cmb_ControlType.SelectedItem = Control.ControlType;
			}

			// The default value is editable only for bound controls, matching ApplyChanges, which
			// saves it only in bound mode.
			txt_DefaultValue.IsEnabled = chk_ControlIsBound.IsChecked.Value;

			chk_ControlIsUnBound.FontWeight = FontWeights.Normal;
			chk_ControlIsLabel.FontWeight = FontWeights.Normal;
			chk_ControlIsBound.FontWeight = FontWeights.Normal;
			if (chk_ControlIsBound.IsChecked.Value)
			{
				chk_ControlIsBound.FontWeight = FontWeights.Bold;
			}
			if (chk_ControlIsUnBound.IsChecked.Value)
			{
				chk_ControlIsUnBound.FontWeight = FontWeights.Bold;
			}
			if (chk_ControlIsLabel.IsChecked.Value)
			{
				chk_ControlIsLabel.FontWeight = FontWeights.Bold;
			}
		}

		/// <summary>
		/// Loads the groups of the site and lets the user pick the groups to select people from.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void bt_SelectGroups_Click(object sender, RoutedEventArgs e)
		{
			// Loads the site's users and groups from the template list's url; only groups are
			// offered for picking.
			UserLoader loader = new UserLoader(FormTemplate.MossList.Url, false, "", false);
			
			loader.UsersOrGroupsLoadCompleted += (s2, e2) =>
			{

				// Re-enabled whether the load succeeded or failed.
				bt_SelectGroups.IsEnabled = true;
				if (e2.Error != null)
				{
					DialogWindow.ShowErrorMessageBox(e2.Error.Message, "", "Error Occurred", false);
					return;
				}
				List<string> groupNames = new List<string>();

				foreach (UserOrGroup user in e2.UsersOrGroups)
				{
					if (user.IsGroup)
						groupNames.Add(user.Name);
				}
				var ug = new DelimitedFixedListDesigner();
				ug.FlowDirection = this.FlowDirection;

				// The picker starts from the current delimited group text and, on OK, replaces it
				// with the chosen groups.
				ug.Init(txt_People_SpecificGroupToSelectFrom.Text, groupNames.ToArray());
				var window = new DialogWindow();
				window.FontFamily = this.FontFamily;
				Size windowSize = new Size(300, 330);
				Point windowPos = new Point((Application.Current.MainWindow.ActualWidth / 2) - (windowSize.Width / 2), (Application.Current.MainWindow.ActualHeight / 2) - (windowSize.Height / 2));
				window.Init(ug, "Select Groups", windowPos, windowSize);

				ug.OKClicked += (s3, e3) =>
				{
					window.Close();
					txt_People_SpecificGroupToSelectFrom.Focus();
					txt_People_SpecificGroupToSelectFrom.Text = ug.DelimitedString;
				};

				ug.CancelClicked += (s3, e3) =>
				{
					window.Close();
				};

				window.ShowDialog(parent: null);
			};
			// Disabled while the request runs so a second load can't start.
			bt_SelectGroups.IsEnabled = false;
			loader.Load("");
		}


		void FixExtraConfiguration()
		{
			// A throwaway control carries the selected type only to ask the toolbox for that
			// type's property bag.
			FormControl ctlTemp = new FormControl();
			ctlTemp.ControlType = cmb_ControlType.SelectedItem as string;

			var bag = ToolboxLoader.GetPropBag(ctlTemp.ControlType);
			if (bag != null)
			{
				// The stored extra settings are loaded into the bag before it is shown, so the
				// tree opens with the saved values.
				string extraprops = Control.ExtraConfiguration;
				if (!string.IsNullOrEmpty(extraprops))
				{
					try
					{
						bag.Deserialize(extraprops);
					}
					catch
					{
						//Sometimes due to configuration changes in the FormControl the serialized 
						//version of the settings could be incompatible with the control and hence the
						//load could fail, so we protect is with the try/catch, and simply ignore errors!!
					}
				}
			}

			// ExtraTree edits the bag for the current control; when the type has no bag it is
			// initialised with null.
			ExtraTree.SourceControl = Control;
			ExtraTree.Init(bag, false);

			// The tree's own OK and Cancel are hidden because ApplyChanges serialises the tree's
			// properties directly.
			ExtraTree.bt_OK.Visibility = Visibility.Collapsed;
			ExtraTree.bt_Cancel.Visibility = Visibility.Collapsed;
		}



		private void lbl_Criteria_MouseLeftButtonDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
		{
			// Clicking the summary label opens the same criteria designer as the button.
			bt_DesignLookupCriteria_Click(null, null);
		}

		void FixCriteriaLabel()
		{
			// Empty criteria show 'No Criteria'. Otherwise the text is parsed through a ListQuery
			// and each criterion adds one line, e.g. three criteria give three lines; the last
			// uses ShortDisplayStringNoClause and the others ShortDisplayString.
			lbl_Criteria.Text = "";
			if (String.IsNullOrEmpty(txt_LookupCriteria.Text))
			{
				lbl_Criteria.Text = "No Criteria";
				return;
			}
			ListQuery lq = new ListQuery();
			lq.CriteriaAsString = txt_LookupCriteria.Text;
			foreach (SearchSpec ss in lq.Criteria)
			{
				if (lbl_Criteria.Text != "")
					lbl_Criteria.Text += "\n";
				if (ss == lq.Criteria.Last())
				{
					lbl_Criteria.Text += ss.ShortDisplayStringNoClause;
				}
				else
				{
					lbl_Criteria.Text += ss.ShortDisplayString;

				}
			}
		}

		private void bt_EditScript_Click(object sender, RoutedEventArgs e)
		{
			// The script editor uses a monospace font and fills the main window less 20 in each
			// direction, centred, e.g. 1000 by 700 gives a 980 by 680 window at (10, 10). Only OK
			// writes the text back.
			var window = new DialogWindow();
			window.FontFamily = this.FontFamily;

			var form = new TextEditForm();
			form.Init(txt_ValueChangeScript.Text);
			form.SetFontFamily("Courier New");

			form.OKClicked += (s2, e2) =>
			{
				txt_ValueChangeScript.Text = form.Content;
				window.Close();
			};

			form.CloseClicked += (s2, e2) =>
			{
				window.Close();
			};
			Size windowSize = new Size(Application.Current.MainWindow.ActualWidth - 20, Application.Current.MainWindow.ActualHeight - 20);
			Point windowPos = new Point((Application.Current.MainWindow.ActualWidth / 2) - (windowSize.Width / 2), (Application.Current.MainWindow.ActualHeight / 2) - (windowSize.Height / 2));
			window.Init(form, "Edit Script", windowPos, windowSize);
			window.ShowDialog(parent: null);
		}
		private void bt_LookupHelp_Click(object sender, RoutedEventArgs e)
		{
			var popup = new DialogWindow();

			// The menu is placed below the button: the point (-140, button height) in button
			// coordinates is mapped through the screen into main-window coordinates. In
			// right-to-left layout (0, button height) is used instead and its X is mirrored
			// against the main window width, e.g. x 300 in a 1000-wide window becomes 700.
			Point offset = Application.Current.MainWindow.PointFromScreen(bt_LookupHelp.PointToScreen(new Point(-140, bt_LookupHelp.ActualHeight)));
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = Application.Current.MainWindow.PointFromScreen(bt_LookupHelp.PointToScreen(new Point(0, bt_LookupHelp.ActualHeight)));
			}
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = new Point(Application.Current.MainWindow.ActualWidth - offset.X, offset.Y);
			}
			List<LinkMenuItem> items = new List<LinkMenuItem>();
			items.Add(new LinkMenuItem() { Text = "Lookup Options", Url = "http://help.example/pages/support-community/kb/power-forms-controls/control-properties#LOOKUP", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Hierarchical Lookups", Url = "http://help.example/pages/support-community/kb/power-forms-lookups/power-forms-define-hierarchical-comboboxes", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Complex Query Examples", Url = "http://help.example/pages/support-community/kb/power-forms-list-queries/power-forms-complex-list-query-example", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });

			// The menu's owner is the DialogWindow reached two Grid levels up, so this editor must
			// sit in a Grid inside a Grid inside that DialogWindow for the lookup to find it.
			UIHelper.ShowLinkMenu(((Parent as Grid).Parent as Grid).Parent as DialogWindow, offset, items.ToArray(), false);
		}

		private void bt_LayoutHelp_Click(object sender, RoutedEventArgs e)
		{
			var popup = new DialogWindow();

			// Same placement and owner rules as the lookup help menu.
			Point offset = Application.Current.MainWindow.PointFromScreen(bt_LayoutHelp.PointToScreen(new Point(-140, bt_LayoutHelp.ActualHeight)));
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = Application.Current.MainWindow.PointFromScreen(bt_LayoutHelp.PointToScreen(new Point(0, bt_LayoutHelp.ActualHeight)));
			}
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = new Point(Application.Current.MainWindow.ActualWidth - offset.X, offset.Y);
			}
			List<LinkMenuItem> items = new List<LinkMenuItem>();
			items.Add(new LinkMenuItem() { Text = "Display Options", Url = "http://help.example/pages/support-community/kb/power-forms-controls/control-display-options", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Form Controls", Url = "http://help.example/pages/support-community/kb/power-forms-controls", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });

			UIHelper.ShowLinkMenu(((Parent as Grid).Parent as Grid).Parent as DialogWindow, offset, items.ToArray(), false);
		}

		private void bt_GeneralHelp_Click(object sender, RoutedEventArgs e)
		{
			var popup = new DialogWindow();

			// Same placement and owner rules as the lookup help menu.
			Point offset = Application.Current.MainWindow.PointFromScreen(bt_GeneralHelp.PointToScreen(new Point(-140, bt_GeneralHelp.ActualHeight)));
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = Application.Current.MainWindow.PointFromScreen(bt_GeneralHelp.PointToScreen(new Point(0, bt_GeneralHelp.ActualHeight)));
			}
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = new Point(Application.Current.MainWindow.ActualWidth - offset.X, offset.Y);
			}
			List<LinkMenuItem> items = new List<LinkMenuItem>();
			items.Add(new LinkMenuItem() { Text = "General Options", Url = "http://help.example/pages/support-community/kb/power-forms-controls/control-properties#GENERAL", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Calculated Fields & Enabled/Visibility Formulas", Url = "http://help.example/pages/support-community/kb/power-forms-scripting-and-formulas/power-forms-define-calculated-fields", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });

			UIHelper.ShowLinkMenu(((Parent as Grid).Parent as Grid).Parent as DialogWindow, offset, items.ToArray(), false);
		}

		private void bt_ValueHelp_Click(object sender, RoutedEventArgs e)
		{
			var popup = new DialogWindow();

			// Same placement and owner rules as the lookup help menu, with six help links.
			Point offset = Application.Current.MainWindow.PointFromScreen(bt_ValueHelp.PointToScreen(new Point(-140, bt_ValueHelp.ActualHeight)));
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = Application.Current.MainWindow.PointFromScreen(bt_ValueHelp.PointToScreen(new Point(0, bt_ValueHelp.ActualHeight)));
			}
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = new Point(Application.Current.MainWindow.ActualWidth - offset.X, offset.Y);
			}
			List<LinkMenuItem> items = new List<LinkMenuItem>();
			items.Add(new LinkMenuItem() { Text = "Value Options", Url = "http://help.example/pages/support-community/kb/power-forms-controls/control-properties#VALUE", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Setting Default Values", Url = "http://help.example/pages/support-community/kb/power-forms-scripting-and-formulas/power-forms-set-default-values", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Calculated Fields & Formulas", Url = "http://help.example/pages/support-community/kb/power-forms-scripting-and-formulas/power-forms-define-calculated-fields", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Define List Queries", Url = "http://help.example/pages/support-community/kb/power-forms-list-queries/power-forms-querying-sharepoint-lists-and-displaying-results", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Calling Web Services", Url = "http://help.example/pages/support-community/kb/power-forms-web-services/power-forms-calling-external-web-services-and-displaying-data", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Getting external values using web posts", Url = "http://help.example/pages/support-community/kb/power-forms-web-services/power-forms-getting-external-values-using-web-posts", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });

			UIHelper.ShowLinkMenu(((Parent as Grid).Parent as Grid).Parent as DialogWindow, offset, items.ToArray(), false);
		}

		private void bt_ExtraHelp_Click(object sender, RoutedEventArgs e)
		{
			var popup = new DialogWindow();

			// Same placement and owner rules as the lookup help menu.
			Point offset = Application.Current.MainWindow.PointFromScreen(bt_ExtraHelp.PointToScreen(new Point(-140, bt_ExtraHelp.ActualHeight)));
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = Application.Current.MainWindow.PointFromScreen(bt_ExtraHelp.PointToScreen(new Point(0, bt_ExtraHelp.ActualHeight)));
			}
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = new Point(Application.Current.MainWindow.ActualWidth - offset.X, offset.Y);
			}
			List<LinkMenuItem> items = new List<LinkMenuItem>();
			items.Add(new LinkMenuItem() { Text = "Extra Configuration Options", Url = "http://help.example/pages/support-community/kb/power-forms-controls/control-properties#EXTRA", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Extra Properties Reference", Url = "http://help.example/pages/support-community/kb/power-forms-controls/power-forms-define-extra-control-parameters", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });

			UIHelper.ShowLinkMenu(((Parent as Grid).Parent as Grid).Parent as DialogWindow, offset, items.ToArray(), false);
		}

		private void bt_ScriptHelp_Click(object sender, RoutedEventArgs e)
		{
			var popup = new DialogWindow();

			// Same placement and owner rules as the lookup help menu.
			Point offset = Application.Current.MainWindow.PointFromScreen(bt_ScriptHelp.PointToScreen(new Point(-140, bt_ScriptHelp.ActualHeight)));
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = Application.Current.MainWindow.PointFromScreen(bt_ScriptHelp.PointToScreen(new Point(0, bt_ScriptHelp.ActualHeight)));
			}
			if (FlowDirection == FlowDirection.RightToLeft)
			{
				offset = new Point(Application.Current.MainWindow.ActualWidth - offset.X, offset.Y);
			}
			List<LinkMenuItem> items = new List<LinkMenuItem>();
			items.Add(new LinkMenuItem() { Text = "Script Options", Url = "http://help.example/pages/support-community/kb/power-forms-controls/control-properties#SCRIPTS", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Python Script in PowerForms", Url = "http://help.example/pages/support-community/kb/power-forms-scripting-and-formulas/power-forms-ironpython", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Scripting Examples", Url = "http://help.example/pages/support-community/kb/power-forms-scripting-and-formulas/script-examples", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });
			items.Add(new LinkMenuItem() { Text = "Scripting Help Index", Url = "http://help.example/pages/support-community/kb/power-forms-scripting-and-formulas", WindowOptions = "width=990, height=730, scrollbars=yes, resizable=yes" });

			UIHelper.ShowLinkMenu(((Parent as Grid).Parent as Grid).Parent as DialogWindow, offset, items.ToArray(), false);
		}  
		
		/// <summary>
		/// Shared Checked handler for the lookup radios, also called directly; it returns when
		/// rd_LookupList isn't assigned yet, which can happen if a radio raises Checked while the
		/// XAML is still loading.
		/// </summary>
		private void rd_Lookup_Checked(object sender, RoutedEventArgs e)
		{
						
			// Fix the display for the pane
			if (rd_LookupList == null) return;
			// Each source panel is visible exactly when its radio is checked; 'None' has no panel,
			// so with it checked all panels collapse.
			grd_LookupList.Visibility = rd_LookupList.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
			grd_LookupListQuery.Visibility = rd_LookupListQuery.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
			grd_LookupSQL.Visibility = rd_LookupSqlQuery.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
			grd_LookupWS.Visibility = rd_LookupWebService.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
			grd_LookupStaticValues.Visibility = rd_LookupStatic.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
			grd_LookupUsers.Visibility = rd_LookupUsersOrGroups.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
			grd_LookupBDC.Visibility = rd_LookupBDCData.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
			grd_LookupMetadata.Visibility = rd_LookupMetadata.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
		}
	}
}
