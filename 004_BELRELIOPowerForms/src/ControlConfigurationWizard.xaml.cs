/*
 * Runs a multi-step WPF wizard that edits the settings of one FormControl inside a FormTemplate.
 * Init copies the control's current values into the wizard's checkboxes, combos and text boxes. It
 * also calls the change handlers directly, so every dependent panel matches the loaded state. Next
 * and Previous move CurrentSection through the steps, skipping the lookup or people steps
 * depending on the chosen control type. ShowSection shows only that step's grid and decides which
 * buttons are usable. Lookup lists load asynchronously through ListInfoLoader, with
 * ServicesRunning counting pending calls. On Finish, Validate jumps back to the first step holding
 * bad input; otherwise ApplyValues writes everything onto FormControl and FinishClicked is raised.
 */
#pragma warning disable 436
namespace BELRELIO.PowerForms {
	using System;
	using System.Windows;
	using System.Windows.Media;
	using System.Windows.Controls;
	using BELRELIO.PowerForms.Core;
	using BELRELIO.PowerForms.RunTimeDesign;
	using System.Linq;
	using BELRELIO.PowerForms.Lib;
	using WSListInfo = BELRELIO.PowerForms.Lib.WSListInfo;
	using System.Collections.Generic;
	using BELRELIO.PowerForms.Core.ControlConfiguration;
	using BELRELIO.PowerForms.Controls;
	using System.Reflection;

	public partial class ControlConfigurationWizard : UserControl
	{
		/// <summary>
		/// The control being edited. ApplyValues writes the final settings back into this same
		/// object, and cmb_BoundField_SelectionChanged already replaces its ListProperty whenever
		/// the bound field changes.
		/// </summary>
		FormControl FormControl;
		/// <summary>
		/// Supplies the choices the wizard offers: field names, list queries, web service calls,
		/// named controls and the underlying MossList with its fields and URL.
		/// </summary>
		FormTemplate FormTemplate;

		/// <summary>
		/// The order of the members is not used for navigation; bt_Next_Click and bt_Previous_Click
		/// spell out every transition explicitly.
		/// </summary>
		private enum WizardSections { Binding, ControlType, People, LookupDetails, LookupAdvanced, Extra, ValueFrom };
		/// <summary>
		/// Starts as Binding because that is the enum's zero value, so the first ShowSection call
		/// in Init shows the binding step.
		/// </summary>
		private WizardSections CurrentSection;

		/// <summary>
		/// Raised only after Validate succeeds and ApplyValues has written the settings into
		/// FormControl.
		/// </summary>
		public event EventHandler FinishClicked;

		/// <summary>
		/// Raised by bt_Cancel_Click with a null EventArgs.
		/// </summary>
		public event EventHandler CancelClicked;

		/// <summary>
		/// The list details returned by the last successful LoadListInfo call; its Views and Fields
		/// fill the view, constraint, display and value combos.
		/// </summary>
		WSListInfo.List SelectedList;

		/// <summary>
		/// Mirrors whether any asynchronous load is pending; it is set and cleared only through the
		/// ServicesRunning setter.
		/// </summary>
		private bool SuspendUpdates;

		public ControlConfigurationWizard()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Count of loader calls started but not yet completed; each start increments it and each
		/// completion handler decrements it, on both the success and the error path.
		/// </summary>
		private int _ServicesRunning;

		public int ServicesRunning
		{
			get
			{
				return _ServicesRunning;
			}
			set
			{
				// Any positive count sets SuspendUpdates. Zero or a negative result resets the
				// count to 0 and clears the flag. For example, a decrement from 0 gives -1, which
				// is stored as 0.
				_ServicesRunning = value;
				if (_ServicesRunning > 0) { SuspendUpdates = true; return; }
				_ServicesRunning = 0;
				SuspendUpdates = false;
			}
		}

		/// <summary>
		/// The order of steps matters here. The bound-field combo must be filled before the binding
		/// radios are restored, and FixListPropertyInfo must run before the static lookup values
		/// are restored. Handlers are called with null arguments because they ignore sender and e
		/// and only read the current checkbox and combo state.
		/// </summary>
		public void Init(FormControl c, FormTemplate t)
		{
			FormControl = c;
			FormTemplate = t;

			ShowSection();

			//cmb_bound
			List<string> fl = new List<string>();
			// The "-" entry means no field. Code elsewhere treats index 0 of this combo as that
			// entry, for example with SelectedIndex <= 0 checks.
			fl.Add("-");
			fl.AddRange(FormTemplate.GetFieldNames());
			fl.Sort();
			cmb_BoundField.ItemsSource = fl.ToArray();
			cmb_BoundField.SelectedIndex = 0;

			// Both binding modes share cmb_BoundField. TargetFieldName takes priority over
			// LabelForControl, and a control with neither is restored as unbound.
			if (!String.IsNullOrEmpty(c.TargetFieldName))
			{
				cmb_BoundField.SelectedItem = c.TargetFieldName;
				chk_ControlIsBound.IsChecked = true;
			}
			else if (!String.IsNullOrEmpty(c.LabelForControl))
			{
				cmb_BoundField.SelectedItem = c.LabelForControl;
				chk_ControlIsLabel.IsChecked = true;
			}
			else
			{
				chk_ControlIsUnBound.IsChecked = true;
			}
			// Syncs FormControl.ListProperty with the restored bound field, looking it up in
			// MossList.Fields when the control is bound to a real field.
			cmb_BoundField_SelectionChanged(null, null);


			//Control Name Type

			chk_ControlIsUnBound_Checked(null, null);



			//cmb_control Type
			cmb_ControlType.ItemsSource = ToolboxLoader.GetControlTypeNames();


			// The type combo is filled only after the binding handler ran, so the saved type is
			// selected again here.
			if (!string.IsNullOrEmpty(c.ControlType)) cmb_ControlType.SelectedItem = c.ControlType;
			chk_TextIsMultiline.IsChecked = c.TextMultiLine;
			chk_Required.IsChecked = c.IsRequired;

			// Only the caption reflects whether the underlying list column is required; the
			// checkbox value itself comes from the control's IsRequired.
			if (c.ListProperty != null && c.ListProperty.Required) chk_Required.Content = "Control is Required (List Column is Required)";
			else if (c.ListProperty != null && !c.ListProperty.Required) chk_Required.Content = "Control is Required (List Column is not Required)";
			else chk_Required.Content = "Control is Required";

			// Refreshes the multiline checkbox visibility, rebuilds the Extra property tree and
			// recomputes the buttons for the restored type.
			cmb_ControlType_SelectionChanged(null, null);

			//People
			chk_PeopleOnly.IsChecked = FormControl.People_AllowPeopleSelectionOnly;
			// Must run before the group checkbox is restored. When people-only is off, this call
			// disables and clears the group checkbox.
			chk_PeopleOnly_Checked(null, null);

			chk_SelectUsersFromGroup.IsChecked = !String.IsNullOrEmpty(FormControl.People_SpecificGroupToSelectFrom);
			chk_SelectUsersFromGroup_Checked(null, null);

			// A null group name becomes an empty text box.
			txt_GroupNames.Text = FormControl.People_SpecificGroupToSelectFrom ?? "";

			// When the bound column has choices, this fills txt_StaticValues with them and
			// disables it. The static branch below then keeps the column's choices instead of the
			// saved definition.
			FixListPropertyInfo();

			// An empty list id means a static lookup. Otherwise the URL is restored and LoadLists
			// starts fetching lists; its completion selects Lookup_ListId, which triggers
			// LoadSelectedList.
			if (string.IsNullOrEmpty(c.Lookup_ListId))
			{
				chk_LookupIsStatic.IsChecked = true;
				if (txt_StaticValues.IsEnabled) txt_StaticValues.Text = c.Lookup_StaticValuesDefinition ?? "";
			}
			else
			{
				chk_LookupFromList.IsChecked = true;
				txt_LookupUrl.Text = c.Lookup_Url;
				LoadLists();
			}

			chk_LookupFromList_Checked(null, null);

			// Index 0 is "Text" and index 1 is "Lookup".
			cmb_LookupQueryType.ItemsSource = LookupQueryTypeDataSource;

			txt_LookupCriteria.Text = c.LookupCriteriaAsString();

			//Preload Data
			chk_PreloadData.IsChecked = c.Lookup_PreloadData;
			// Starts unchecked; LoadSelectedList checks it again once list info arrives, if either
			// constraint combo resolves to a saved field. Static lookups therefore stay unchecked.
			chk_LookupHasConstraint.IsChecked = false;
			chk_LookupHasConstraint_Checked(null, null);
			Lib.Utils.SetComboValue(cmb_LookupQueryType, c.Lookup_ConstraintQueryType, true);

			// If the saved query type is not one of the two entries, the combo falls back to
			// "Lookup".
			if (cmb_LookupQueryType.SelectedIndex < 0) cmb_LookupQueryType.SelectedIndex = 1;

			FixExtraConfiguration();

			//Lookup/Value-From: List_query
			List<string> lqs = new List<string>();
			// Only the query names are offered; ApplyValues stores the chosen name in
			// Detail_ListQueryName.
			foreach (var lq in FormTemplate.ListQueries) lqs.Add(lq.Name);
			cmb_ValueListQuery.ItemsSource = lqs;

			//Value From: WebService

			List<string> ws = new List<string>();
			foreach (var wsc in FormTemplate.WebServiceCalls) ws.Add(wsc.Name);

			cmb_ValueWebService.ItemsSource = ws;

			// The value source is chosen by the first non-empty setting in this order: static
			// value, formula, list query, web service, web post, and otherwise user input.
			// ApplyValues clears all sources before setting one, so a saved control normally
			// carries only one.
			if (!String.IsNullOrEmpty(c.Value))
			{
				txt_StaticValue.Text = c.Value;
				chk_ValueIsStatic.IsChecked = true;
			}
			else if (!String.IsNullOrEmpty(c.CalculationFormula))
			{
				txt_CalculationFormula.Text = c.CalculationFormula;
				chk_CalculateForNewItemsOnly.IsChecked = c.CalculateForNewItemsOnly;
				chk_ValueFromFormula.IsChecked = true;
			}
			else if (!string.IsNullOrEmpty(c.Detail_ListQueryName))
			{
				cmb_ValueListQuery.SelectedItem = c.Detail_ListQueryName;
				chk_ValueFromListQuery.IsChecked = true;
			}
			else if (!string.IsNullOrEmpty(c.Value_WebServiceName))
			{
				cmb_ValueWebService.SelectedItem = c.Value_WebServiceName;
				chk_ValueFromWebService.IsChecked = true;
			}
			else if (!string.IsNullOrEmpty(c.Value_PostUrl))
			{
				txt_WebPostUrl.Text = c.Value_PostUrl;
				chk_ValueFromWebPost.IsChecked = true;
			}
			else chk_ValueFromUser.IsChecked = true;


			// Shared handler for all value-source radios; it shows the panel for whichever one is
			// checked.
			chk_ValueFromUser_Checked(null, null);

		}

		/// <summary>
		/// Builds a throwaway FormControl carrying only the selected type, just to get an input
		/// control instance. If that instance is an IPropertyBagProvider, its PropertyBag is filled
		/// from the saved ExtraConfiguration and shown in ExtraTree. Because it always reloads from
		/// FormControl, changing the type discards edits made in the tree during this session.
		/// </summary>
		private void FixExtraConfiguration()
		{
			//Extra

			IInputControl test = new FormControl { ControlType = cmb_ControlType.SelectedItem as string }.CreateInputControl();

			// An empty bag is the fallback, so the tree still initialises when no input control is
			// created or it has no property bag.
			ConfigurationBag b = new ConfigurationBag();
			if (test != null && test is IPropertyBagProvider) b = (test as IPropertyBagProvider).PropertyBag;


			var ecv = FormControl.ExtraConfiguration;

			if (test != null && !string.IsNullOrEmpty(ecv))
			{
				// Found by name through reflection; Type.GetMethod(string) searches only public
				// methods, and a type without this method skips migration.
				var m = test.GetType().GetMethod("MigrateExtraConfiguration");
				// Only saved text that does not start with "<" goes through the migration method.
				// Text starting with "<" is passed straight to Deserialize.
				if (m != null && !string.IsNullOrEmpty(ecv) && !ecv.StartsWith("<"))
				{
					ecv = (string)m.Invoke(test, new object[] { FormControl.ExtraConfiguration });
				}
				// A failing Deserialize is swallowed, leaving the bag as it was before the call.
				try
				{
					b.Deserialize(ecv);
				}
				catch
				{

				}
			}

			ExtraTree.Init(b, false);
			// The tree's own OK and Cancel buttons are hidden because the wizard's Finish reads
			// the tree directly through ExtraTree.PropTree.Properties.Serialize.
			ExtraTree.bt_OK.Visibility = Visibility.Collapsed;
			ExtraTree.bt_Cancel.Visibility = Visibility.Collapsed;
		}

		/// <summary>
		/// When the bound column has choices, they are joined with ", ". For example, Choices
		/// {"Red","Green"} become "Red, Green", shown in the label and placed in the static-values
		/// box, which is then disabled. Without choices the box is enabled and keeps its current
		/// text.
		/// </summary>
		private void FixListPropertyInfo()
		{
			if (FormControl.ListProperty != null && FormControl.ListProperty.Choices != null && FormControl.ListProperty.Choices.Length > 0)
			{
				string choices = "";
				foreach (var choice in FormControl.ListProperty.Choices)
				{
					if (choices != "") choices += ", ";
					choices += choice;
				}
				lbl_StaticValues.Text = "Underlying choices in the list : " + choices;
				txt_StaticValues.Text = choices;
				txt_StaticValues.IsEnabled = false;
			}
			else { lbl_StaticValues.Text = "No choices defined in the list"; txt_StaticValues.IsEnabled = true; }

			// Shows the list column type next to the prompt whenever the control is bound to a
			// column.
			if (FormControl.ListProperty == null) lbl_ControlType.Text = "Select the type of the control";
			else
				lbl_ControlType.Text = "Select the type of the control (List Column Type is " + FormControl.ListProperty.Type + ")";


		}

		/// <summary>
		/// Recomputes the whole view from CurrentSection and is called after nearly every change.
		/// Exactly one step grid is visible. Previous is disabled on the first step, and on the
		/// last step Next is replaced by Finish. Step-specific rules then may disable Next again.
		/// </summary>
		private void ShowSection()
		{
			grd_BINDING.Visibility = CurrentSection == WizardSections.Binding ? Visibility.Visible : Visibility.Collapsed;
			grd_CONTROL_TYPE.Visibility = CurrentSection == WizardSections.ControlType ? Visibility.Visible : Visibility.Collapsed;
			grd_PEOPLE.Visibility = CurrentSection == WizardSections.People ? Visibility.Visible : Visibility.Collapsed;
			grd_LOOKUP.Visibility = CurrentSection == WizardSections.LookupDetails ? Visibility.Visible : Visibility.Collapsed;
			grd_LOOKUP2.Visibility = CurrentSection == WizardSections.LookupAdvanced ? Visibility.Visible : Visibility.Collapsed;
			grd_EXTRA.Visibility = CurrentSection == WizardSections.Extra ? Visibility.Visible : Visibility.Collapsed;
			// The Extra row collapses to zero height on every other step and takes star-sized
			// space only while the property tree is shown.
			if (grd_EXTRA.Visibility == Visibility.Collapsed) row_Extra.Height = new GridLength(0);
			else row_Extra.Height = new GridLength(100, GridUnitType.Star);
			grd_VALUE_FROM.Visibility = CurrentSection == WizardSections.ValueFrom ? Visibility.Visible : Visibility.Collapsed;
			if (CurrentSection == WizardSections.Binding)
			{
				bt_Previous.IsEnabled = false;
			}
			else bt_Previous.IsEnabled = true;

			if (CurrentSection == WizardSections.ValueFrom)
			{
				bt_Next.IsEnabled = false;
				bt_Next.Visibility = Visibility.Collapsed;
				bt_Finish.Visibility = Visibility.Visible;
			}
			else
			{
				bt_Next.IsEnabled = true;
				bt_Next.Visibility = Visibility.Visible;
				bt_Finish.Visibility = Visibility.Collapsed;
			}


			//Special Cases
			if (CurrentSection == WizardSections.Binding)
			{
				// Bound mode needs a real field: index 0 is "-" and -1 is no selection, so both
				// block Next.
				if (chk_ControlIsBound.IsChecked == true && cmb_BoundField.SelectedIndex <= 0)
				{
					bt_Next.IsEnabled = false;
				}
			}


			if (CurrentSection == WizardSections.ControlType)
			{
				if (cmb_ControlType.SelectedIndex < 0)
				{
					bt_Next.IsEnabled = false;
				}

				// Remembers the preload choice, then hides and clears the checkbox, and restores
				// it only for lookup or people types. Any other type therefore has preload saved
				// as false by ApplyValues.
				bool preload = chk_PreloadData.IsChecked == true ? true : false;
				chk_PreloadData.Visibility = Visibility.Collapsed;
				chk_PreloadData.IsChecked = false;

				if (IsLookup() || IsPeoplePicker())
				{
					chk_PreloadData.Visibility = Visibility.Visible;
					chk_PreloadData.IsChecked = preload;
				}
			}

			if (CurrentSection == WizardSections.LookupAdvanced)
			{
				// An enabled constraint needs both combos past the "-" entry before Next is
				// allowed.
				if (chk_LookupHasConstraint.IsChecked == true && (cmb_ConstraintBy.SelectedIndex <= 0 || cmb_ConstraintTarget.SelectedIndex <= 0)) bt_Next.IsEnabled = false;
				else bt_Next.IsEnabled = true;
			}


		}

		private void bt_ApplyLookupUrl_Click(object sender, RoutedEventArgs e)
		{
			LoadLists();
		}

		/// <summary>
		/// Clears every dependent combo first, so data from a previous URL does not remain, then
		/// stops if the URL is empty. On completion it fills cmb_LookupList with ComboItems holding
		/// each list's ID and Title, then reselects the saved list id. That selection change starts
		/// LoadSelectedList.
		/// </summary>
		private void LoadLists()
		{
			cmb_LookupList.ItemsSource = null;
			cmb_LookupView.ItemsSource = null;
			cmb_ConstraintBy.ItemsSource = null;
			cmb_ConstraintTarget.ItemsSource = null;
			cmb_LookupDisplayField.ItemsSource = null;
			cmb_LookupValueField.ItemsSource = null;

			if (String.IsNullOrEmpty(txt_LookupUrl.Text)) return;

			ListInfoLoader l = new ListInfoLoader();
			l.ListCollectionLoadingCompleted +=
			(s, e) =>
			{
				if (e.Error != null)
				{
					ServicesRunning--;
					BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox(e.Error.Message, "", "Error Occurred", false);
					return;
				}
				List<ComboItem> items = new List<ComboItem>();
				foreach (var li in e.Lists)
				{
					items.Add(new ComboItem { Id = li.ID, Name = li.Title });
				}
				cmb_LookupList.DisplayMemberPath = "Name";
				cmb_LookupList.ItemsSource = items;
				if (FormControl != null) Lib.Utils.SetComboValue(cmb_LookupList, FormControl.Lookup_ListId, true, true);
				ServicesRunning--;
			};

			// Incremented before LoadLists starts, so a completion raised during the call still
			// decrements from a positive count.
			ServicesRunning++;
			l.LoadLists(txt_LookupUrl.Text);
		}

		/// <summary>
		/// Static values and list-based lookup each show their own grid, driven by their own radio.
		/// </summary>
		private void chk_LookupFromList_Checked(object sender, System.Windows.RoutedEventArgs e)
		{
			grd_LookupList.Visibility = chk_LookupFromList.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
			grd_LookupStaticValues.Visibility = chk_LookupIsStatic.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;
		}



		#region Binding


		/// <summary>
		/// Shared handler for the binding radios. The field combo is visible in bound and label
		/// modes. Label mode forces the "Label" type, and the other modes reset the type combo to
		/// the type stored on FormControl, not to one picked earlier in this session.
		/// </summary>
		private void chk_ControlIsUnBound_Checked(object sender, System.Windows.RoutedEventArgs e)
		{
			cmb_BoundField.Visibility = chk_ControlIsBound.IsChecked.Value || chk_ControlIsLabel.IsChecked.Value ? Visibility.Visible : Visibility.Collapsed;

			if (chk_ControlIsLabel.IsChecked.Value) cmb_ControlType.SelectedItem = "Label";
			else cmb_ControlType.SelectedItem = FormControl.ControlType;


			ShowSection();
		}

		#endregion



		/// <summary>
		/// For example, "PeoplePicker" goes ControlType → People → Extra → ValueFrom, and
		/// "ComboBox" goes ControlType → LookupDetails → LookupAdvanced → Extra. Other types go
		/// straight to Extra. ValueFrom has no branch because Next is hidden there.
		/// </summary>
		private void bt_Next_Click(object sender, RoutedEventArgs e)
		{
			if (CurrentSection == WizardSections.Binding) { CurrentSection = WizardSections.ControlType; }
			else if (CurrentSection == WizardSections.ControlType)
			{
				if (IsLookup()) CurrentSection = WizardSections.LookupDetails;
				else if (IsPeoplePicker()) CurrentSection = WizardSections.People;
				else CurrentSection = WizardSections.Extra;
			}
			else if (CurrentSection == WizardSections.LookupDetails) CurrentSection = WizardSections.LookupAdvanced;
			else if (CurrentSection == WizardSections.People) CurrentSection = WizardSections.Extra;
			else if (CurrentSection == WizardSections.LookupAdvanced) CurrentSection = WizardSections.Extra;
			else if (CurrentSection == WizardSections.Extra) CurrentSection = WizardSections.ValueFrom;
			ShowSection();
		}

		/// <summary>
		/// Exact, case-sensitive comparison against seven type names; a null selection gives false.
		/// </summary>
		private bool IsLookup()
		{
			string ctrl = cmb_ControlType.SelectedItem as string;

			if (ctrl == "ComboBox") return true;
			if (ctrl == "LookupPicker") return true;
			if (ctrl == "MultiLookupPicker") return true;
			if (ctrl == "MultiRadioButtons") return true;
			if (ctrl == "AutoCompleteTextBox") return true;
			if (ctrl == "MultiChoiceCheckboxes") return true;
			if (ctrl == "TreeViewLookupPicker") return true;
			return false;

		}

		/// <summary>
		/// Three type names count as people pickers, compared the same way as in IsLookup.
		/// </summary>
		private bool IsPeoplePicker()
		{
			string ctrl = cmb_ControlType.SelectedItem as string;

			if (ctrl == "PeoplePicker") return true;
			if (ctrl == "MultiPeoplePicker") return true;
			if (ctrl == "PeopleComboBox") return true;
			return false;

		}

		private void bt_Cancel_Click(object sender, RoutedEventArgs e)
		{
			if (CancelClicked != null) CancelClicked(this, null);
		}

		/// <summary>
		/// Mirrors bt_Next_Click. From Extra it returns to the branch step that the current control
		/// type would have passed through; Binding has no branch.
		/// </summary>
		private void bt_Previous_Click(object sender, RoutedEventArgs e)
		{
			if (CurrentSection == WizardSections.ValueFrom) CurrentSection = WizardSections.Extra;
			else if (CurrentSection == WizardSections.Extra)
			{
				if (IsLookup()) CurrentSection = WizardSections.LookupAdvanced;
				else if (IsPeoplePicker()) CurrentSection = WizardSections.People;
				else CurrentSection = WizardSections.ControlType;
			}
			else if (CurrentSection == WizardSections.LookupDetails) CurrentSection = WizardSections.ControlType;
			else if (CurrentSection == WizardSections.People) CurrentSection = WizardSections.ControlType;
			else if (CurrentSection == WizardSections.LookupAdvanced) CurrentSection = WizardSections.LookupDetails;
			else if (CurrentSection == WizardSections.ControlType) { CurrentSection = WizardSections.Binding; }
			ShowSection();
		}

		/// <summary>
		/// With no FinishClicked subscriber, nothing is validated or saved. Validate runs first, so
		/// a failed check leaves the values ApplyValues writes untouched.
		/// </summary>
		private void bt_Finish_Click(object sender, RoutedEventArgs e)
		{
			if (FinishClicked != null)
			{
				//first let's check if everything is ok
				var validated = Validate();
				if (validated == true)
				{

					ApplyValues();

					FinishClicked(this, null);
				}
			}
		}

		/// <summary>
		/// Unchecking disables all three combos and resets both constraint combos to their "-"
		/// entry. ShowSection then recomputes whether Next is allowed on the advanced lookup step.
		/// </summary>
		private void chk_LookupHasConstraint_Checked(object sender, System.Windows.RoutedEventArgs e)
		{
			if (chk_LookupHasConstraint.IsChecked.Value == true)
			{
				cmb_ConstraintBy.IsEnabled = true;

				cmb_ConstraintTarget.IsEnabled = true;

				cmb_LookupQueryType.IsEnabled = true;

			}
			else
			{
				cmb_ConstraintBy.IsEnabled = false;
				cmb_ConstraintBy.SelectedItem = "-";

				cmb_ConstraintTarget.IsEnabled = false;
				cmb_ConstraintTarget.SelectedItem = "-";

				cmb_LookupQueryType.IsEnabled = false;
			}

			ShowSection();
		}


		string[] LookupQueryTypeDataSource = new string[] { "Text", "Lookup" };

		/// <summary>
		/// The bound field is matched by exact name against MossList.Fields, and FirstOrDefault
		/// gives null when no field matches. Unbound, label mode or the "-" entry clear
		/// ListProperty.
		/// </summary>
		private void cmb_BoundField_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			if (chk_ControlIsBound.IsChecked.Value && cmb_BoundField.SelectedIndex > 0)
			{
				FormControl.ListProperty = FormTemplate.MossList.Fields.FirstOrDefault(f => f.Name == (string)cmb_BoundField.SelectedItem);
				FixListPropertyInfo();
			}
			else
			{
				FormControl.ListProperty = null;
			}

			ShowSection();
		}

		private void cmb_ControlType_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			// Concatenating "" turns a null selection into an empty string, so the comparison
			// cannot fail.
			var ct = cmb_ControlType.SelectedItem + "";
			chk_TextIsMultiline.Visibility = ct == "TextBox" ? Visibility.Visible : Visibility.Collapsed;

			// Each control type has its own property bag, so the Extra tree is rebuilt whenever
			// the type changes.
			FixExtraConfiguration();

			ShowSection();
		}

		/// <summary>
		/// Hides every value-source panel, then shows only the checked one. The user-input source
		/// has no panel, so choosing it leaves all of them hidden.
		/// </summary>
		private void chk_ValueFromUser_Checked(object sender, RoutedEventArgs e)
		{

			grd_ValueFormula.Visibility = Visibility.Collapsed;
			grd_ValueListQuery.Visibility = Visibility.Collapsed;
			grd_ValueWebService.Visibility = Visibility.Collapsed;
			grd_ValueWebPost.Visibility = Visibility.Collapsed;
			txt_StaticValue.Visibility = Visibility.Collapsed;


			if (chk_ValueIsStatic.IsChecked == true) txt_StaticValue.Visibility = Visibility.Visible;
			if (chk_ValueFromFormula.IsChecked == true) grd_ValueFormula.Visibility = Visibility.Visible;
			if (chk_ValueFromListQuery.IsChecked == true) grd_ValueListQuery.Visibility = Visibility.Visible;
			if (chk_ValueFromWebService.IsChecked == true) grd_ValueWebService.Visibility = Visibility.Visible;
			if (chk_ValueFromWebPost.IsChecked == true) grd_ValueWebPost.Visibility = Visibility.Visible;

		}

		/// <summary>
		/// The formula designer is offered the names of all template controls that have a non-empty
		/// Name. The 300x330 dialog is centred on the main window. For example, a 1000x800 window
		/// gives a top-left point of (350, 235). OK copies the designer's Formula into the text
		/// box.
		/// </summary>
		private void bt_SetupFormula_Click(object sender, RoutedEventArgs e)
		{
			FormulaDesigner f = new FormulaDesigner();
			f.FlowDirection = FlowDirection;
			List<string> fl = new List<string>();
			foreach (var c in FormTemplate.Controls)
			{
				if (!String.IsNullOrEmpty(c.Name)) fl.Add(c.Name);
			}

			f.Init(txt_CalculationFormula.Text, fl.ToArray(), FormTemplate);

			DialogWindow w = new DialogWindow();
			w.FontFamily = FontFamily;
			Size s = new Size(300, 330);
			Point p = new Point(Application.Current.MainWindow.ActualWidth / 2 - s.Width / 2, Application.Current.MainWindow.ActualHeight / 2 - s.Height / 2);
			w.Init(f, "Setup Calculation Formula", p, s);
			f.OKClicked += new EventHandler(
				(s2, e2) =>
				{

					w.Close();
					txt_CalculationFormula.Focus();
					txt_CalculationFormula.Text = f.Formula;
				});
			f.CancelClicked += new EventHandler(
				(s2, e2) =>
				{
					w.Close();
				});

			w.ShowDialog();
		}


		private void cmb_LookupList_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			LoadSelectedList();
		}

		/// <summary>
		/// With no list selected, every dependent combo is cleared. Otherwise the list info is
		/// fetched. The views get a leading "-" entry with an empty Id. Constraint-by is filled
		/// from this form's template fields, while constraint target, display and value are filled
		/// from the selected list's fields. Each combo then reselects the saved FormControl
		/// setting, falling back to its first entry.
		/// </summary>
		private void LoadSelectedList()
		{
			if (cmb_LookupList.SelectedItem == null)
			{
				SelectedList = null;
				cmb_LookupView.ItemsSource = null;

				cmb_LookupValueField.ItemsSource = null;

				cmb_LookupDisplayField.ItemsSource = null;

				cmb_ConstraintBy.ItemsSource = null;
				cmb_ConstraintTarget.ItemsSource = null;
				return;
			}
			// LoadLists fills this combo only with ComboItems, whose Id is the list id passed to
			// LoadListInfo.
			ComboItem li = cmb_LookupList.SelectedItem as ComboItem;

			ListInfoLoader l = new ListInfoLoader();
			l.ListInfoLoadingCompleted +=
				(s, e) =>
				{
					if (e.Error != null)
					{
						ServicesRunning--;
						BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox(e.Error.Message, "", Core.Localizer.Instance.GetTranslation("Generic_Error"), false);
						return;
					}
					SelectedList = e.List;

					List<ComboItem> items = new List<ComboItem>();
					items.Add(new ComboItem { Id = "", Name = "-" });
					foreach (var v in SelectedList.Views)
					{
						items.Add(new ComboItem { Id = v.ID, Name = v.Name });
					}
					cmb_LookupView.DisplayMemberPath = "Name";
					cmb_LookupView.ItemsSource = items;
					if (FormControl != null) Lib.Utils.SetComboValue(cmb_LookupView, FormControl.Lookup_ViewId, true, true);
					if (cmb_LookupView.SelectedItem == null) cmb_LookupView.SelectedIndex = 0;

					List<string> fl = new List<string>();
					fl.Add("-");
					fl.AddRange(FormTemplate.GetFieldNames());
					fl.Sort();
					cmb_ConstraintBy.ItemsSource = fl;
					Lib.Utils.SetComboValue(cmb_ConstraintBy, FormControl.Lookup_ConstraintSourceFieldName, true);
					if (cmb_ConstraintBy.SelectedItem == null) cmb_ConstraintBy.SelectedItem = "-";

					List<string> flSelectedList = new List<string>();
					flSelectedList.Add("-");
					foreach (var lf in SelectedList.Fields)
					{
						flSelectedList.Add(lf.Name);
					}
					flSelectedList.Sort();
					cmb_ConstraintTarget.ItemsSource = flSelectedList;
					Lib.Utils.SetComboValue(cmb_ConstraintTarget, FormControl.Lookup_ConstraintTargetFieldName, true);
					if (cmb_ConstraintTarget.SelectedItem == null) cmb_ConstraintTarget.SelectedIndex = 0;



					cmb_LookupDisplayField.ItemsSource = flSelectedList;
					Lib.Utils.SetComboValue(cmb_LookupDisplayField, FormControl.Lookup_DisplayFieldName, true);
					if (cmb_LookupDisplayField.SelectedItem == null) cmb_LookupDisplayField.SelectedIndex = 0;

					cmb_LookupValueField.ItemsSource = flSelectedList;
					Lib.Utils.SetComboValue(cmb_LookupValueField, FormControl.Lookup_ValueFieldName, true);
					if (cmb_LookupValueField.SelectedItem == null) cmb_LookupValueField.SelectedIndex = 0;


					// A constraint counts as configured when either side resolved to something
					// past the "-" entry. The handler call then enables or disables the related
					// combos to match.
					chk_LookupHasConstraint.IsChecked = cmb_ConstraintBy.SelectedIndex > 0 || cmb_ConstraintTarget.SelectedIndex > 0;
					chk_LookupHasConstraint_Checked(null, null);

					ServicesRunning--;
				};

			// Incremented before the load starts, so the completion's decrement always has a
			// matching start.
			ServicesRunning++;
			l.LoadListInfo(txt_LookupUrl.Text, li.Id);

		}


		/// <summary>
		/// Returns silently until a list has been loaded. The designer receives the selected list's
		/// field names, including "-", taken from the display-field combo.
		/// </summary>
		private void bt_DesignLookupCriteria_Click(object sender, RoutedEventArgs e)
		{
			if (cmb_LookupDisplayField.ItemsSource == null) return;

			System.Collections.IEnumerable items = cmb_LookupDisplayField.ItemsSource;
			ListQueryCriteriaDesigner l = new ListQueryCriteriaDesigner();
			l.FlowDirection = FlowDirection;
			l.Init(txt_LookupCriteria.Text, items);

			DialogWindow w = new DialogWindow();
			w.FontFamily = FontFamily;
			Size s = new Size(300, 330);
			Point p = new Point(Application.Current.MainWindow.ActualWidth / 2 - s.Width / 2, Application.Current.MainWindow.ActualHeight / 2 - s.Height / 2);
			w.Init(l, "Setup Criteria", p, s);
			l.OKClicked += new EventHandler(
				(s2, e2) =>
				{

					w.Close();
					txt_LookupCriteria.Focus();
					txt_LookupCriteria.Text = l.CriteriaString;
				});
			l.CancelClicked += new EventHandler(
				(s2, e2) =>
				{
					w.Close();
				});

			w.ShowDialog();
		}



		/// <summary>
		/// Writes the wizard state onto FormControl in fixed groups. Non-lookup types clear every
		/// lookup setting. A static lookup clears the list settings, and a list lookup reads the
		/// list combos. Part 2 then decides the constraint fields on its own. Finally all value
		/// sources are reset and only the checked one is set.
		/// </summary>
		private void ApplyValues()
		{

			#region Setting Binding Property

			if (chk_ControlIsUnBound.IsChecked == true)
			{
				FormControl.TargetFieldName = "";
				FormControl.LabelForControl = "";
			}
			else if (chk_ControlIsBound.IsChecked == true)
			{
				FormControl.TargetFieldName = (string)cmb_BoundField.SelectedItem;
				FormControl.LabelForControl = "";
			}
			else if (chk_ControlIsLabel.IsChecked == true)
			{
				FormControl.TargetFieldName = "";
				FormControl.LabelForControl = (string)cmb_BoundField.SelectedItem;
			}

			#endregion

			#region Setting Control Type


			FormControl.ControlType = (string)cmb_ControlType.SelectedItem;
			FormControl.IsRequired = chk_Required.IsChecked.Value;

			// Multiline is kept only for TextBox; every other type saves false.
			if (FormControl.ControlType != "TextBox")
				FormControl.TextMultiLine = false;
			else FormControl.TextMultiLine = chk_TextIsMultiline.IsChecked.Value;

			#endregion

			#region People
			FormControl.People_AllowPeopleSelectionOnly = chk_PeopleOnly.IsChecked.Value;
			// People settings are saved for every type. The group name is kept only while its
			// checkbox is checked.
			FormControl.People_SpecificGroupToSelectFrom = "";
			if (chk_SelectUsersFromGroup.IsChecked == true) FormControl.People_SpecificGroupToSelectFrom = txt_GroupNames.Text;
			#endregion

			#region Lookup Part 1

			FormControl.Lookup_PreloadData = chk_PreloadData.IsChecked.Value;

			if (!IsLookup())
			{
				FormControl.Lookup_StaticValuesDefinition = "";
				FormControl.Lookup_Entity = "";
				FormControl.Lookup_ListId = "";
				FormControl.Lookup_ConstraintQueryType = "";
				FormControl.Lookup_ConstraintSourceFieldName = "";
				FormControl.Lookup_ConstraintTargetFieldName = "";
				FormControl.Lookup_Criteria = null;
				FormControl.Lookup_DisplayFieldName = "";
				FormControl.Lookup_Url = "";
				FormControl.Lookup_ValueFieldName = "";
				FormControl.Lookup_ViewId = "";
			}
			else
			{
				if (chk_LookupIsStatic.IsChecked == true)
				{
					FormControl.Lookup_StaticValuesDefinition = txt_StaticValues.Text;
					FormControl.Lookup_Entity = "";
					FormControl.Lookup_ListId = "";
					FormControl.Lookup_ConstraintQueryType = "";
					FormControl.Lookup_ConstraintSourceFieldName = "";
					FormControl.Lookup_ConstraintTargetFieldName = "";
					FormControl.Lookup_Criteria = null;
					FormControl.Lookup_DisplayFieldName = "";
					FormControl.Lookup_Url = "";
					FormControl.Lookup_ValueFieldName = "";
					FormControl.Lookup_ViewId = "";

				}
				else if (chk_LookupFromList.IsChecked == true)
				{

					FormControl.Lookup_DisplayFieldName = Lib.Utils.GetComboValue(cmb_LookupDisplayField);
					FormControl.Lookup_ValueFieldName = Lib.Utils.GetComboValue(cmb_LookupValueField);



					// Validate has already required a selected list, and this combo holds only
					// ComboItems, so the cast yields an item here.
					FormControl.Lookup_Entity = (cmb_LookupList.SelectedItem as ComboItem).Name;
					FormControl.Lookup_ListId = (cmb_LookupList.SelectedItem as ComboItem).Id;
					FormControl.Lookup_StaticValuesDefinition = "";
					FormControl.Lookup_Url = txt_LookupUrl.Text;
					FormControl.Lookup_ViewId = Lib.Utils.GetComboValue(cmb_LookupView);

					FormControl.SetLookupCriteriaFromString(txt_LookupCriteria.Text);
				}
			}
			#endregion

			#region Lookup Part 2

			// Constraint fields are cleared unless the type is a lookup and the constraint box is
			// checked.
			if (!IsLookup() || chk_LookupHasConstraint.IsChecked != true)
			{
				FormControl.Lookup_ConstraintSourceFieldName = "";
				FormControl.Lookup_ConstraintTargetFieldName = "";
				FormControl.Lookup_ConstraintQueryType = "";
			}
			else
			{
				FormControl.Lookup_ConstraintSourceFieldName = Lib.Utils.GetComboValue(cmb_ConstraintBy);
				// The "-" placeholder is stored as an empty field name.
				if (FormControl.Lookup_ConstraintSourceFieldName == "-") FormControl.Lookup_ConstraintSourceFieldName = "";
				FormControl.Lookup_ConstraintTargetFieldName = Lib.Utils.GetComboValue(cmb_ConstraintTarget);
				if (FormControl.Lookup_ConstraintTargetFieldName == "-") FormControl.Lookup_ConstraintTargetFieldName = "";
				FormControl.Lookup_ConstraintQueryType = Lib.Utils.GetComboValue(cmb_LookupQueryType);


			}
			#endregion

			#region Value From

			// The Extra tree is serialized for every control type, not only lookups.
			FormControl.ExtraConfiguration = ExtraTree.PropTree.Properties.Serialize(true);

			// Every value source is reset first, so only the checked one carries a value. User
			// input leaves all of them empty.
			FormControl.Value = "";
			FormControl.CalculationFormula = "";
			FormControl.CalculateForNewItemsOnly = false;
			FormControl.IsCalculated = false;
			FormControl.Value_PostUrl = "";
			FormControl.Value_WebServiceName = "";
			FormControl.Detail_ListQueryName = "";
			if (chk_ValueIsStatic.IsChecked == true)
			{
				FormControl.Value = txt_StaticValue.Text;
			}
			else if (chk_ValueFromUser.IsChecked == true)
			{
			}
			else if (chk_ValueFromFormula.IsChecked == true)
			{
				FormControl.CalculationFormula = txt_CalculationFormula.Text;
				FormControl.CalculateForNewItemsOnly = chk_CalculateForNewItemsOnly.IsChecked.Value;
				FormControl.IsCalculated = true;
			}
			else if (chk_ValueFromListQuery.IsChecked == true)
			{
				FormControl.Detail_ListQueryName = Lib.Utils.GetComboValue(cmb_ValueListQuery);
			}
			else if (chk_ValueFromWebService.IsChecked == true)
			{
				FormControl.Value_WebServiceName = Lib.Utils.GetComboValue(cmb_ValueWebService);
			}
			else if (chk_ValueFromWebPost.IsChecked == true)
			{
				FormControl.Value_PostUrl = txt_WebPostUrl.Text;
			}
			#endregion

		}

		/// <summary>
		/// Checks run in a fixed order. The first failure switches to the step holding the bad
		/// input, shows an error and returns false. A static lookup needs its own values only when
		/// the bound column supplies no choices. A list lookup needs a list, plus display and value
		/// fields past "-". Web service and list query sources need a selection, and web post needs
		/// a non-blank URL.
		/// </summary>
		private bool Validate()
		{
			#region Lookup
			if (IsLookup() && chk_LookupIsStatic.IsChecked == true)
			{
				if ((FormControl.ListProperty == null || FormControl.ListProperty.Choices == null || FormControl.ListProperty.Choices.Length == 0))
				{
					if (txt_StaticValues.Text.Trim() == "")
					{
						CurrentSection = WizardSections.LookupDetails;
						ShowSection();
						BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox("You have not provided the static values for this lookup control", "", Core.Localizer.Instance.GetTranslation("Generic_Error"), false);
						return false;
					}
				}
			}

			if (IsLookup() && chk_LookupFromList.IsChecked == true)
			{
				if (cmb_LookupList.SelectedIndex < 0)
				{
					CurrentSection = WizardSections.LookupDetails;
					ShowSection();
					BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox("You have not provided the list that the lookup control will get values from", "", Core.Localizer.Instance.GetTranslation("Generic_Error"), false);
					return false;
				}
			}

			if (IsLookup() && chk_LookupFromList.IsChecked == true)
			{
				if (cmb_LookupDisplayField.SelectedIndex <= 0)
				{
					CurrentSection = WizardSections.LookupDetails;
					ShowSection();
					BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox("You have not provided the Display Field for the control", "", Core.Localizer.Instance.GetTranslation("Generic_Error"), false);
					return false;
				}
			}

			if (IsLookup() && chk_LookupFromList.IsChecked == true)
			{
				if (cmb_LookupValueField.SelectedIndex <= 0)
				{
					CurrentSection = WizardSections.LookupDetails;
					ShowSection();
					BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox("You have not provided the Value Field for the control", "", Core.Localizer.Instance.GetTranslation("Generic_Error"), false);
					return false;
				}
			}
			#endregion

			#region ValueFrom

			if (chk_ValueFromWebService.IsChecked == true && cmb_ValueWebService.SelectedIndex < 0)
			{
				CurrentSection = WizardSections.ValueFrom;
				ShowSection();
				BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox("You have selected that the value for this control will be provided by a web service and you have not selected a web service from the list", "", Core.Localizer.Instance.GetTranslation("Generic_Error"), false);
				return false;
			}

			if (chk_ValueFromListQuery.IsChecked == true && cmb_ValueListQuery.SelectedIndex < 0)
			{
				CurrentSection = WizardSections.ValueFrom;
				ShowSection();
				BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox("You have selected that the value for this control will be provided by a list query and you have not selected a list query from the list", "", Core.Localizer.Instance.GetTranslation("Generic_Error"), false);
				return false;
			}

			if (chk_ValueFromWebPost.IsChecked.Value && txt_WebPostUrl.Text.Trim() == "")
			{
				CurrentSection = WizardSections.ValueFrom;
				ShowSection();
				BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox("You have selected that the value for this control will be provided by a web request and you have not provided the url of that request", "", Core.Localizer.Instance.GetTranslation("Generic_Error"), false);
				return false;
			}

			#endregion


			return true;
		}

		/// <summary>
		/// A constraint combo change can enable or disable Next on the advanced lookup step.
		/// </summary>
		private void cmb_ConstraintBy_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			ShowSection();
		}

		private void cmb_ConstraintTarget_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			ShowSection();
		}

		#region People Selection

		/// <summary>
		/// Group selection is only possible in people-only mode. Turning people-only off also
		/// unchecks the group box, so ApplyValues saves an empty group.
		/// </summary>
		private void chk_PeopleOnly_Checked(object sender, RoutedEventArgs e)
		{
			if (chk_PeopleOnly.IsChecked.Value)
			{
				chk_SelectUsersFromGroup.IsEnabled = true;
			}
			else
			{
				chk_SelectUsersFromGroup.IsEnabled = false;
				chk_SelectUsersFromGroup.IsChecked = false;
			}
		}

		/// <summary>
		/// Loads users and groups, then opens a designer listing only the entries flagged IsGroup;
		/// OK writes its delimited string into the group name box. Navigation and people controls
		/// stay disabled while loading. The completion handler re-enables them before checking for
		/// errors, so a failed load also restores them.
		/// </summary>
		private void bt_SelectGroups_Click(object sender, RoutedEventArgs e)
		{
			// bt_Next, bt_Previous, bt_Cancel, chk_SelectUsersFromGroup, chk_PeopleOnly, bt_SelectGroups

			UserLoader l = new UserLoader(FormTemplate.MossList.Url, false, "", false);
			l.UsersOrGroupsLoadCompleted += new EventHandler<UsersOrGroupsLoadEventArgs>(
				(s2, e2) =>
				{
					bt_Next.IsEnabled = true;
					bt_Previous.IsEnabled = true;
					bt_Cancel.IsEnabled = true;
					chk_SelectUsersFromGroup.IsEnabled = true;
					chk_PeopleOnly.IsEnabled = true;
					bt_SelectGroups.IsEnabled = true;

					if (e2.Error != null)
					{
						BELRELIO.PowerForms.Controls.DialogWindow.ShowErrorMessageBox(e2.Error.Message, "", "Error Occurred", false);
						return;
					}
					List<string> groups = new List<string>();
					foreach (var u in e2.UsersOrGroups)
					{
						if (u.IsGroup) groups.Add(u.Name);
					}
					DelimitedFixedListDesigner f = new DelimitedFixedListDesigner();
					f.FlowDirection = FlowDirection;
					f.Init(txt_GroupNames.Text, groups.ToArray());
					BELRELIO.PowerForms.Controls.DialogWindow w = new BELRELIO.PowerForms.Controls.DialogWindow();
					w.FontFamily = FontFamily;
					Size s = new Size(300, 330);
					Point p = new Point(Application.Current.MainWindow.ActualWidth / 2 - s.Width / 2, Application.Current.MainWindow.ActualHeight / 2 - s.Height / 2);
					w.Init(f, "Select Groups", p, s);
					f.OKClicked += new EventHandler(
						(s3, e3) =>
						{

							w.Close();
							txt_GroupNames.Focus();
							txt_GroupNames.Text = f.DelimitedString;
						});
					f.CancelClicked += new EventHandler(
						(s3, e3) =>
						{
							w.Close();
						});

					w.ShowDialog();
				});
			// Disabled before Load starts, so the completion handler's re-enabling always comes
			// after this.
			bt_Next.IsEnabled = false;
			bt_Previous.IsEnabled = false;
			bt_Cancel.IsEnabled = false;
			chk_SelectUsersFromGroup.IsEnabled = false;
			chk_PeopleOnly.IsEnabled = false;
			bt_SelectGroups.IsEnabled = false;
			l.Load("");
		}

		/// <summary>
		/// The group name box and its picker button are visible only while the group checkbox is
		/// checked.
		/// </summary>
		private void chk_SelectUsersFromGroup_Checked(object sender, RoutedEventArgs e)
		{
			if (chk_SelectUsersFromGroup.IsChecked.Value)
			{
				txt_GroupNames.Visibility = Visibility.Visible;
				bt_SelectGroups.Visibility = Visibility.Visible;
			}
			else
			{
				txt_GroupNames.Visibility = Visibility.Collapsed;
				bt_SelectGroups.Visibility = Visibility.Collapsed;
			}
		}

		#endregion




	}
}
#pragma warning restore 436
