/*
 * Edits the form-wide options of a FormTemplate in a WPF user control, covering size, header,
 * culture and calendar, toolbar and button toggles, print settings, lifecycle scripts, font and
 * toolbar icons. Init stores the template and copies its values into the controls, and
 * ApplyChanges writes the control values back into that same object, so Init must run before
 * ApplyChanges. The script combo box keys on ComboItem.Id and shows one script text box at a time,
 * and that visibility also decides which box the full-screen editor edits. Leaving the culture box
 * rebuilds the calendar list, and the close button raises DesignerClose.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerForms.Controls;
using System.Globalization;

namespace BELRELIO.PowerForms
{
    public partial class FormOptionsEditor : UserControl
    {
        public int DefaultColumns = 2;

        #region Events

        /// <summary>
        /// Raised by the close button with null event args, so handlers must not read e; closing or
        /// hiding the designer is left to the subscriber.
        /// </summary>
        public event EventHandler DesignerClose;
        
        #endregion

        #region Constructors

        /// <summary>
        /// InitializeComponent has to run first because every named control used below exists only
        /// after it. The other combo boxes get fixed string lists here, and Init later selects from
        /// them by value.
        /// </summary>
        public FormOptionsEditor()
        {
            InitializeComponent();
            // The Id values are the keys that cmb_Script_SelectionChanged, FixHelp and
            // MarkScriptComboItems compare against, so they must stay in step. Name is only the
            // label, and MarkScriptComboItems rewrites it later; for example "Form Validation"
            // becomes "Validation" or "Validation (*)". The Id "Cancel" is the entry labelled
            // "Form Closing".
            List<ComboItem> scriptValues = new List<ComboItem>();
            scriptValues.Add(new ComboItem {Id = "Validation", Name = "Form Validation"});
            scriptValues.Add(new ComboItem { Id = "LoadCompleted", Name = "Load Completed" });
            scriptValues.Add(new ComboItem { Id = "SaveCompleted", Name = "Save Completed" });
            scriptValues.Add(new ComboItem { Id = "DeleteCompleted", Name = "Delete Completed" });
            scriptValues.Add(new ComboItem { Id = "Cancel", Name = "Form Closing" });
            scriptValues.Add(new ComboItem { Id = "Includes", Name = "Includes" });
            scriptValues.Add(new ComboItem { Id = "FormDesignLoaded", Name = "Form Design Loaded" });
            cmb_Script.ItemsSource = scriptValues;
            cmb_Script.SelectedIndex = 0;
            // Called directly so the Validation editor, its async checkbox and its help text are
            // shown at construction without relying on a selection event.
            cmb_Script_SelectionChanged(null, null);

            // Stays disabled until txt_Culture_LostFocus builds a calendar list from a valid
            // culture name.
            cmb_Calendar.IsEnabled = false;

            // The items are plain strings, which lets ApplyChanges cast SelectedItem to string and
            // lets Init select with SelectedValue using the template's stored string. Index 0 of
            // each list is also the default that ApplyChanges uses when nothing is selected.
            this.cmb_HAlign.Items.Add("Center");
            this.cmb_HAlign.Items.Add("Left");
            this.cmb_HAlign.Items.Add("Right");
            this.cmb_HAlign.SelectedIndex = 0;

            this.cmb_TabAnimation.Items.Add("FadeIn");
            this.cmb_TabAnimation.Items.Add("None");
            this.cmb_TabAnimation.SelectedIndex = 0;

            this.cmb_ShowProgressForm.Items.Add("Always");
            this.cmb_ShowProgressForm.Items.Add("Never");
            this.cmb_ShowProgressForm.Items.Add("InitialLoading");
            this.cmb_ShowProgressForm.Items.Add("LazyLoading");
            this.cmb_ShowProgressForm.SelectedIndex = 0;

            // Unlike the other three lists, ApplyChanges has no default for this one: with no
            // selection, the template keeps its previous ToolbarPosition.
            this.cmb_ToolbarPosition.Items.Add("Top");
            this.cmb_ToolbarPosition.Items.Add("Bottom");
            this.cmb_ToolbarPosition.SelectedIndex = 0;
        }

        void bt_CloseDesigner_Click(object sender, RoutedEventArgs e)
        {
            // The null check covers the case where nobody has subscribed; without it the invoke
            // would throw a NullReferenceException.
            if (DesignerClose != null)
                DesignerClose(this, null);
        }

        #endregion
        public bool IgnoreCustomizations = false;
        public string ControlToSelect;
        private FormControl newControl;
        private FormControl SelectedControl;

        public void Init(FormTemplate template)
        {
            this.FormTemplate = template;
            txt_Condition.Text = this.FormTemplate.Condition ?? "";
            txt_ListHeader.Text = this.FormTemplate.Header ?? "";

            txt_ListHeight.Text = this.FormTemplate.Height.ToString();
            txt_ListWidth.Text = this.FormTemplate.Width.ToString();

            this.txt_Culture.Text = this.FormTemplate.Culture ?? "";
            // Builds the calendar list for the loaded culture. The calendar it tries to reselect
            // is whatever the combo held before, so the template's own calendar is applied
            // separately on the next line.
            txt_Culture_LostFocus(null, null);
            // Selects the stored calendar name. If it is empty or not in the list, the first entry
            // is selected instead. When the culture is empty or invalid the list is empty, and
            // nothing is selected.
            Utils.SetComboValue(this.cmb_Calendar, this.FormTemplate.Calendar  ?? "", true);
            if (this.cmb_Calendar.SelectedItem == null)
                if (this.cmb_Calendar.Items.Count > 0) this.cmb_Calendar.SelectedIndex = 0;


            // Each checkbox mirrors a bool on the template. ApplyChanges reads these back, and
            // most of them are guarded against an indeterminate (null) state.
            this.chk_ShowLoginName.IsChecked = this.FormTemplate.ShowUserLoginName;
            this.chk_ShowHeader.IsChecked = this.FormTemplate.ShowHeader;

            this.chk_ShowToolbar.IsChecked = this.FormTemplate.ShowToolbar;
            this.chk_AllowNew.IsChecked = this.FormTemplate.AllowNew;
            this.chk_ShowSaveButton.IsChecked = this.FormTemplate.ShowSaveButton;
            this.chk_ShowSaveAndExitButton.IsChecked = this.FormTemplate.ShowSaveAndExitButton;
            this.chk_AllowDelete.IsChecked = this.FormTemplate.AllowDelete;
            this.chk_ShowPrint.IsChecked = this.FormTemplate.ShowPrint;
            this.chk_ShowAlertMe.IsChecked = this.FormTemplate.ShowAlertMe;
            this.chk_ShowCancelButton.IsChecked = this.FormTemplate.ShowCancelButton;
            this.chk_ShowAttachments.IsChecked = this.FormTemplate.ShowAttachments;
            this.chk_SaveLocalizations.IsChecked = this.FormTemplate.SaveLocalizations;
            this.chk_ToolbarImageOnly.IsChecked = this.FormTemplate.ToolbarImageOnly;
            this.chk_ToolbarTooltips.IsChecked = this.FormTemplate.ToolbarTooltips;
            this.chk_RTL.IsChecked = this.FormTemplate.RTL;
            this.chk_AsyncValidation.IsChecked = this.FormTemplate.AsyncValidation;
            this.chk_AsyncLoadCompleted.IsChecked = this.FormTemplate.AsyncLoadCompleted;
            this.chk_AsyncSaveCompleted.IsChecked = this.FormTemplate.AsyncSaveCompleted;
            this.chk_AsyncDeleteCompleted.IsChecked = this.FormTemplate.AsyncDeleteCompleted;

            // Colors.Transparent is passed as the fallback for the stored border color string.
            this.RequiredFieldColorPicker.SelectedColor = Utils.GetColor(this.FormTemplate.RequiredFieldBorderColor, Colors.Transparent);

            this.txt_LocalizationsUrl.Text = this.FormTemplate.LocalizationsUrl ?? "";
            this.txt_HelpPage.Text = this.FormTemplate.HelpPage ?? "";
            this.chk_MarkRequiredFields.IsChecked = this.FormTemplate.MarkRequiredFields;

            this.txt_PrintControls.Text = this.FormTemplate.PrintControls ?? "";
            this.txt_PrintHeaders.Text = this.FormTemplate.PrintHeaders ?? "";
            this.txt_PrintTemplate.Text = this.FormTemplate.PrintTemplate ?? "";
            this.txt_PrintCaption.Text = this.FormTemplate.PrintCaption ?? "";

            // Each script has its own text box, whether visible or not. They are all filled before
            // MarkScriptComboItems so the "(*)" markers match the loaded scripts.
            this.txt_ValidationScript.Text = this.FormTemplate.ValidateScript ?? "";
            this.txt_LoadCompletedScript.Text = this.FormTemplate.LoadCompletedScript ?? "";
            this.txt_SaveCompletedScript.Text = this.FormTemplate.SaveCompletedScript ?? "";
            this.txt_DeleteCompletedScript.Text = this.FormTemplate.DeleteCompletedScript ?? "";
            this.txt_CancelScript.Text = this.FormTemplate.CancelScript ?? "";
            this.txt_FormDesignLoadedScript.Text = this.FormTemplate.FormDesignLoadedScript ?? "";
            this.txt_Includes.Text = this.FormTemplate.Includes ?? "";
            MarkScriptComboItems();

            // Selects by exact string match against the items added in the constructor.
            this.cmb_HAlign.SelectedValue = this.FormTemplate.HAlign;
            this.cmb_TabAnimation.SelectedValue = this.FormTemplate.TabAnimation;
            this.cmb_ShowProgressForm.SelectedValue = this.FormTemplate.ShowProgressForm;
            this.cmb_ToolbarPosition.SelectedValue = this.FormTemplate.ToolbarPosition;

            // FontSize is a double written in the current culture, and ApplyChanges parses it back
            // with Double.TryParse in that same culture.
            this.txt_FontSize.Text = this.FormTemplate.FontSize.ToString();
            this.txt_FontFamily.Text = this.FormTemplate.FontFamily;
            
            

            // Icons is a list of name/value pairs. Each of the nine known names is matched exactly
            // (case-sensitive), and when a name appears more than once the first match wins. A
            // missing name leaves its text box as it was; it is not cleared.
            FieldValue fv = this.FormTemplate.Icons.FirstOrDefault(a => a.Name == "Save");
            if (fv != null) txt_IconSave.Text = fv.Value;
            fv = this.FormTemplate.Icons.FirstOrDefault(a => a.Name == "SaveAndClose");
            if (fv != null) txt_IconSaveAndClose.Text = fv.Value;
            fv = this.FormTemplate.Icons.FirstOrDefault(a => a.Name == "New");
            if (fv != null) txt_IconNew.Text = fv.Value;
            fv = this.FormTemplate.Icons.FirstOrDefault(a => a.Name == "Delete");
            if (fv != null) txt_IconDelete.Text = fv.Value;
            fv = this.FormTemplate.Icons.FirstOrDefault(a => a.Name == "Cancel");
            if (fv != null) txt_IconCancel.Text = fv.Value;
            fv = this.FormTemplate.Icons.FirstOrDefault(a => a.Name == "Help");
            if (fv != null) txt_IconHelp.Text = fv.Value;
            fv = this.FormTemplate.Icons.FirstOrDefault(a => a.Name == "Designer");
            if (fv != null) txt_IconDesigner.Text = fv.Value;
            fv = this.FormTemplate.Icons.FirstOrDefault(a => a.Name == "Edit");
            if (fv != null) txt_IconEdit.Text = fv.Value;
            fv = this.FormTemplate.Icons.FirstOrDefault(a => a.Name == "Print");
            if (fv != null) txt_IconPrint.Text = fv.Value;

        }

        /// <summary>
        /// The template being edited. Only Init assigns it, and ApplyChanges and the culture error
        /// path both dereference it.
        /// </summary>
        FormTemplate FormTemplate;

        /// <summary>
        /// Writes every control value back into the same template object in place; persisting it is
        /// up to the caller. Invalid numbers fall back to fixed defaults rather than raising an
        /// error.
        /// </summary>
        public void ApplyChanges()
        {
            this.FormTemplate.Condition = txt_Condition.Text;
            this.FormTemplate.Header = txt_ListHeader.Text;
            // Convert.ToInt32 throws FormatException for text such as "abc" or "" and
            // OverflowException outside the int range, and the catch turns any of these into 450.
            // For example, "600" gives 600 and "6e2" gives 450.
            try
            {
                this.FormTemplate.Height = Convert.ToInt32(txt_ListHeight.Text);
            }
            catch
            {
                this.FormTemplate.Height = 450;
            }

            // Same parsing as Height, with a fallback width of 500.
            try
            {
                this.FormTemplate.Width = Convert.ToInt32(txt_ListWidth.Text);
            }
            catch
            {
                this.FormTemplate.Width = 500;
            }
            // Set to true first so that an indeterminate ShowHeader checkbox, which is skipped
            // below, still results in true.
            this.FormTemplate.ShowHeader = true;

            this.FormTemplate.Culture = this.txt_Culture.Text;
            // "-" is the placeholder entry for no calendar, added by txt_Culture_LostFocus, and it
            // is stored as an empty string.
            this.FormTemplate.Calendar = Utils.GetComboValue(this.cmb_Calendar);
            if (this.FormTemplate.Calendar == "-") this.FormTemplate.Calendar = "";

            // IsChecked is a nullable bool, so a null (indeterminate) state leaves the template's
            // current value unchanged.
            if (this.chk_ShowLoginName.IsChecked != null)
                this.FormTemplate.ShowUserLoginName = this.chk_ShowLoginName.IsChecked.Value;

            if (this.chk_ShowHeader.IsChecked != null)
                this.FormTemplate.ShowHeader = this.chk_ShowHeader.IsChecked.Value;

            if (this.chk_ShowToolbar.IsChecked != null)
                this.FormTemplate.ShowToolbar = this.chk_ShowToolbar.IsChecked.Value;

            if (this.chk_AllowNew.IsChecked != null)
                this.FormTemplate.AllowNew = this.chk_AllowNew.IsChecked.Value;

            if (this.chk_ShowSaveButton.IsChecked != null)
                this.FormTemplate.ShowSaveButton = this.chk_ShowSaveButton.IsChecked.Value;

            if (this.chk_MarkRequiredFields.IsChecked != null)
                this.FormTemplate.MarkRequiredFields = this.chk_MarkRequiredFields.IsChecked.Value;

            if (this.chk_ShowSaveAndExitButton.IsChecked != null)
                this.FormTemplate.ShowSaveAndExitButton = this.chk_ShowSaveAndExitButton.IsChecked.Value;
          
            if (this.chk_AllowDelete.IsChecked != null)
                this.FormTemplate.AllowDelete = this.chk_AllowDelete.IsChecked.Value;
            if (this.chk_ShowPrint.IsChecked != null)
                this.FormTemplate.ShowPrint = this.chk_ShowPrint.IsChecked.Value;
            if (this.chk_ShowAlertMe.IsChecked != null)
                this.FormTemplate.ShowAlertMe = this.chk_ShowAlertMe.IsChecked.Value;
            if (this.chk_ShowCancelButton.IsChecked != null)
                this.FormTemplate.ShowCancelButton = this.chk_ShowCancelButton.IsChecked.Value;
            if (this.chk_ToolbarImageOnly.IsChecked != null)
                this.FormTemplate.ToolbarImageOnly = this.chk_ToolbarImageOnly.IsChecked.Value;
            if (this.chk_ToolbarTooltips.IsChecked != null)
                this.FormTemplate.ToolbarTooltips = this.chk_ToolbarTooltips.IsChecked.Value;
            if (this.chk_ShowAttachments.IsChecked != null)
                this.FormTemplate.ShowAttachments = this.chk_ShowAttachments.IsChecked.Value;
            if (this.chk_SaveLocalizations.IsChecked != null)
                this.FormTemplate.SaveLocalizations = this.chk_SaveLocalizations.IsChecked.Value;
            // Unlike the guarded toggles above, these read IsChecked.Value directly, so each of
            // these checkboxes must hold true or false at this point.
            this.FormTemplate.RTL = this.chk_RTL.IsChecked.Value;
            this.FormTemplate.AsyncValidation = this.chk_AsyncValidation.IsChecked.Value;
            this.FormTemplate.AsyncLoadCompleted = this.chk_AsyncLoadCompleted.IsChecked.Value;
            this.FormTemplate.AsyncSaveCompleted = this.chk_AsyncSaveCompleted.IsChecked.Value;
            this.FormTemplate.AsyncDeleteCompleted = this.chk_AsyncDeleteCompleted.IsChecked.Value;
            // Turns the picker color back into the string form that Init reads with
            // Utils.GetColor.
            this.FormTemplate.RequiredFieldBorderColor = Utils.GetColorString(this.RequiredFieldColorPicker.SelectedColor);

            this.FormTemplate.LocalizationsUrl = this.txt_LocalizationsUrl.Text;
            this.FormTemplate.HelpPage = this.txt_HelpPage.Text;

            this.FormTemplate.PrintControls = this.txt_PrintControls.Text;
            this.FormTemplate.PrintHeaders = this.txt_PrintHeaders.Text;
            this.FormTemplate.PrintTemplate = this.txt_PrintTemplate.Text;
            this.FormTemplate.PrintCaption = this.txt_PrintCaption.Text;

            // All seven scripts are saved, not just the visible one, because each keeps its own
            // text box.
            this.FormTemplate.ValidateScript = this.txt_ValidationScript.Text;
            this.FormTemplate.LoadCompletedScript = this.txt_LoadCompletedScript.Text;
            this.FormTemplate.SaveCompletedScript = this.txt_SaveCompletedScript.Text;
            this.FormTemplate.DeleteCompletedScript = this.txt_DeleteCompletedScript.Text;
            this.FormTemplate.CancelScript = this.txt_CancelScript.Text;
            this.FormTemplate.FormDesignLoadedScript = this.txt_FormDesignLoadedScript.Text;
            this.FormTemplate.Includes = this.txt_Includes.Text;

            // The fallbacks "Center", "FadeIn" and "Always" match index 0 of the lists filled in
            // the constructor.
            if (this.cmb_HAlign.SelectedItem != null)
                this.FormTemplate.HAlign = (string)this.cmb_HAlign.SelectedItem;
            else
                this.FormTemplate.HAlign = "Center";

            if (this.cmb_TabAnimation.SelectedItem != null)
                this.FormTemplate.TabAnimation = (string)this.cmb_TabAnimation.SelectedItem;
            else
                this.FormTemplate.TabAnimation = "FadeIn";

            if (this.cmb_ShowProgressForm.SelectedItem != null)
                this.FormTemplate.ShowProgressForm = (string)this.cmb_ShowProgressForm.SelectedItem;
            else
                this.FormTemplate.ShowProgressForm = "Always";

            if (this.cmb_ToolbarPosition.SelectedItem != null)
                this.FormTemplate.ToolbarPosition = (string)this.cmb_ToolbarPosition.SelectedItem;


            // TryParse uses the current culture and sets fontSize to 0 on failure, and the result
            // is then clamped to 0–50. For example, "72" becomes 50, "-3" becomes 0 and "abc"
            // becomes 0, while "12.5" stays 12.5 in a culture that uses a dot as the decimal
            // separator.
            double fontSize = 0;
            Double.TryParse(this.txt_FontSize.Text, out fontSize);
            if (fontSize < 0) fontSize = 0;
            if (fontSize > 50) fontSize = 50;
            this.FormTemplate.FontSize = fontSize;
            this.FormTemplate.FontFamily = this.txt_FontFamily.Text;
            






            // The icon list is rebuilt from scratch, always in this fixed order (Cancel, Delete,
            // Designer, Help, New, Edit, Save, SaveAndClose, Print), so any earlier order or any
            // name outside these nine is dropped. Trim is used only for the blank test: "  " is
            // skipped, but " a.png " is stored with its spaces.
            this.FormTemplate.Icons.Clear();
            if (!string.IsNullOrEmpty(this.txt_IconCancel.Text.Trim()))
                this.FormTemplate.Icons.Add(new FieldValue("Cancel", this.txt_IconCancel.Text));
            if (!string.IsNullOrEmpty(this.txt_IconDelete.Text.Trim()))
                this.FormTemplate.Icons.Add(new FieldValue("Delete", this.txt_IconDelete.Text));
            if (!string.IsNullOrEmpty(this.txt_IconDesigner.Text.Trim()))
                this.FormTemplate.Icons.Add(new FieldValue("Designer", this.txt_IconDesigner.Text));
            if (!string.IsNullOrEmpty(this.txt_IconHelp.Text.Trim()))
                this.FormTemplate.Icons.Add(new FieldValue("Help", this.txt_IconHelp.Text));
            if (!string.IsNullOrEmpty(this.txt_IconNew.Text.Trim()))
                this.FormTemplate.Icons.Add(new FieldValue("New", this.txt_IconNew.Text));
            if (!string.IsNullOrEmpty(this.txt_IconEdit.Text.Trim()))
                this.FormTemplate.Icons.Add(new FieldValue("Edit", this.txt_IconEdit.Text));
            if (!string.IsNullOrEmpty(this.txt_IconSave.Text.Trim()))
                this.FormTemplate.Icons.Add(new FieldValue("Save", this.txt_IconSave.Text));
            if (!string.IsNullOrEmpty(this.txt_IconSaveAndClose.Text.Trim()))
                this.FormTemplate.Icons.Add(new FieldValue("SaveAndClose", this.txt_IconSaveAndClose.Text));
            if (!string.IsNullOrEmpty(this.txt_IconPrint.Text.Trim()))
                this.FormTemplate.Icons.Add(new FieldValue("Print", this.txt_IconPrint.Text));

        }

        #region Script Editors

        /// <summary>
        /// Collapses all seven script boxes and all four async checkboxes, then shows the ones for
        /// the selected Id. Only Validation, LoadCompleted, SaveCompleted and DeleteCompleted have
        /// an async option; Cancel, FormDesignLoaded and Includes show just the text box.
        /// UpdateLayout forces a synchronous layout pass before and after the change.
        /// </summary>
        private void cmb_Script_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            this.UpdateLayout();
            this.txt_ValidationScript.Visibility = Visibility.Collapsed;
            this.txt_LoadCompletedScript.Visibility = Visibility.Collapsed;
            this.txt_SaveCompletedScript.Visibility = Visibility.Collapsed;
            this.txt_DeleteCompletedScript.Visibility = Visibility.Collapsed;
            this.txt_CancelScript.Visibility = Visibility.Collapsed;
            this.txt_FormDesignLoadedScript.Visibility = Visibility.Collapsed;
            this.txt_Includes.Visibility = Visibility.Collapsed;
            this.chk_AsyncLoadCompleted.Visibility = Visibility.Collapsed;
            this.chk_AsyncSaveCompleted.Visibility = Visibility.Collapsed;
            this.chk_AsyncDeleteCompleted.Visibility = Visibility.Collapsed;
            this.chk_AsyncValidation.Visibility = Visibility.Collapsed;

            ComboItem c = this.cmb_Script.SelectedItem as ComboItem;
            // With no selection, every script box stays collapsed and FixHelp is skipped, so the
            // help text is left as it was.
            if (c == null) return;
            if (c.Id == "Validation")
            {
                this.txt_ValidationScript.Visibility = Visibility.Visible;
                this.chk_AsyncValidation.Visibility = Visibility.Visible;
            }
            else if (c.Id == "LoadCompleted")
            {
                this.txt_LoadCompletedScript.Visibility = Visibility.Visible;
                this.chk_AsyncLoadCompleted.Visibility = Visibility.Visible;
            }
            else if (c.Id == "SaveCompleted")
            {
                this.txt_SaveCompletedScript.Visibility = Visibility.Visible;
                this.chk_AsyncSaveCompleted.Visibility = Visibility.Visible;
            }
            else if (c.Id == "DeleteCompleted")
            {
                this.txt_DeleteCompletedScript.Visibility = Visibility.Visible;
                this.chk_AsyncDeleteCompleted.Visibility = Visibility.Visible;
            }
            else if (c.Id == "Cancel")
            {
                this.txt_CancelScript.Visibility = Visibility.Visible;
            }
            else if (c.Id == "FormDesignLoaded")
            {
                this.txt_FormDesignLoadedScript.Visibility = Visibility.Visible;
            }
            else if (c.Id == "Includes")
            {
                this.txt_Includes.Visibility = Visibility.Visible;
            }
            this.UpdateLayout();
            // Refreshes the help text so it matches the entry that was just selected.
            FixHelp();
            
        }

        /// <summary>
        /// Builds the help text for the selected script Id. The text is cleared first, so with no
        /// selection the help stays empty. For the four scripts that have an async option, the
        /// async paragraph is appended whatever the checkbox state.
        /// </summary>
        private void FixHelp()
        {
            this.txt_ScriptHelp.Text = "";
            bool async5 = this.chk_AsyncLoadCompleted.IsChecked.Value;
            bool async2 = this.chk_AsyncValidation.IsChecked.Value;
            ComboItem c = this.cmb_Script.SelectedItem as ComboItem;
            if (c == null) return;
            if (c.Id == "Validation")
            {
                // Explains the validation contract: returning a non-empty string cancels the save
                // and shows that string to the user, and in async mode the script reports its
                // result through form.OnValidationCompleted.
                this.txt_ScriptHelp.Text = "The validation script is executed by the time the users saves the current record.\nIn order to cancel saving the list item, the script should return a non-empty string containing the error message that will be presented to the user.\nFor example : \n" +
                   "\nvar c = form.GetControl(\"c_Title\");\nif (c.GetValue() == \"\")\n  return \"The Title is a required field!\";\nelse return \"\";";

                    this.txt_ScriptHelp.Text +=
                    "\n\nIf 'Asynchronous execution' is selected, the script should call the form.OnValidationCompleted(errorMessage) method when the validation is complete.\n" +
                    "This may be used when asynchronous methods must be called within the scipt,\n" +
                    "For example :\n\n" +
                    "var error = \"\";\n" +
                    "var c = form.GetControl(\"c_Title\");\n" +
                    "if (c.GetValue() == \"\")\n  error = \"The Title is a required field!\";\n" +
                    "form.OnValidationCompleted(error);\n"; 

            }
            else if (c.Id == "LoadCompleted")
            {
                // Load Completed runs after the controls are created but before values are applied
                // to them, and the record is reached through form.DataItem. The async paragraph
                // below shows a lookup load followed by form.OnLoadCompleted().
                this.txt_ScriptHelp.Text = "The Load Completed script is executed after the form has been loaded. All controls have been created but the values have not been applied yet to them." +
                                           "\nWithin this script, the current record can be accessed thouth the \"form.DataItem\" object.\nFor example : \n" +
                                           "\nvar c = form.GetControl(\"c_UnboundControl\");\nc.SetValue(form.DataItem.Title);";

                      txt_ScriptHelp.Text +=
                      "\n\nIf 'Asynchronous execution' is selected, the script should call the form.OnLoadCompleted() method.\n" +
                      "This may be used when asynchronous methods must be called during the loading of the form\n" +
                      "In the following example, we load the details of the author of the current record and apply values from the list item to a form control :\n" +
                      "\n" +
                      "var id = \"\";\n" +
                      "if (!IsNullOrEmpty(form.DataItem.Author)) id = GetValueFromLookup(form.DataItem.Author);\n" +
                        "form.LoadRecord(\"http://server.example\", \"User Information List\", id, function(e) \n" +
                        "  {\n" +
                        "    if (!IsNullOrEmpty(e.ErrorMessage)) alert(e.ErrorMessage);\n" +
                        "    else form.GetControl(\"c_AuthorLoginName\").SetValue(e.ListItem.Name);\n" +
                        "    form.OnLoadCompleted();\n" +
                        "});\n"; 
            }
            else if (c.Id == "SaveCompleted")
            {
                this.txt_ScriptHelp.Text = "The Save Completed script is executed after the current item is saved." +
                                           "\nWithin this script, the current record can be accessed thouth the \"form.DataItem\" object.";
                this.txt_ScriptHelp.Text +=
                "\n\nIf 'Asynchronous execution' is selected, the script should call the form.OnSaveCompleted() method.\n" +
                "This may be used when asynchronous methods must be called during the evenet"; 

            }
            else if (c.Id == "DeleteCompleted")
            {
                this.txt_ScriptHelp.Text = "The Delete Completed script is executed after the current item is deleted." +
                                           "\nWithin this script, the current record can be accessed thouth the \"form.DataItem\" object.";
                this.txt_ScriptHelp.Text +=
                    "\n\nIf 'Asynchronous execution' is selected, the script should call the form.OnDeleteCompleted() method.\n" +
                    "This may be used when asynchronous methods must be called during the evenet"; 
            }
            else if (c.Id == "Cancel")
            {
                // Form Closing (Id "Cancel") runs after a save or delete, just before the form
                // closes, and a predefined variable named handled lets the script change the
                // default behaviour.
                this.txt_ScriptHelp.Text =
                "This script is executed just after the record has been saved (or deleted) and the form is about to close." +
                "\nYou can override the default behaviour of the form, by setting the predefined variable named \"handled\" to false.";
            }
            else if (c.Id == "FormDesignLoaded")
            {
                this.txt_ScriptHelp.Text =
                "This script is executed just after the form design has been loaded and before the form is created." +
                "\nYou can change form or control properties here that will override the default ones. \nThe variable \"form\" represents the form design.";
            }
            // A plain if rather than else if; because the Ids are distinct, only one branch can
            // match either way.
            if (c.Id == "Includes")
            {
                this.txt_ScriptHelp.Text = "The content of the includes section are appended inside the final form html. You can add any additional scripts to be included in the form, or define your required styles. For example : " +
                    "\n\n <style>\n" +
                    ".pf-toolbar-button {height:80px;width:75px}\n" +
                    "</style>\n" +
                    "<script>\n" +
                    "function Foo(a) {return a;}\n" +
                    "</script>\n";

            }


        }

        /// <summary>
        /// Rewrites the Name of the ComboItem objects the combo box already holds, adding " (*)"
        /// when that script's text box is non-empty. IsNullOrEmpty treats whitespace as content, so
        /// a script of just " " is still marked. The foreach casts every item to ComboItem, which
        /// holds because the constructor fills the list only with ComboItem objects.
        /// </summary>
        private void MarkScriptComboItems()
        {
            foreach (ComboItem cmb in this.cmb_Script.ItemsSource)
            {
                if (cmb.Id == "Validation")
                {
                    if (!string.IsNullOrEmpty(this.txt_ValidationScript.Text))
                        cmb.Name = "Validation (*)";
                    else cmb.Name = "Validation";
                }
                if (cmb.Id == "LoadCompleted")
                {
                    if (!string.IsNullOrEmpty(this.txt_LoadCompletedScript.Text))
                        cmb.Name = "Load Completed (*)";
                    else cmb.Name = "Load Completed";
                }
                if (cmb.Id == "SaveCompleted")
                {
                    if (!string.IsNullOrEmpty(this.txt_SaveCompletedScript.Text))
                        cmb.Name = "Save Completed (*)";
                    else cmb.Name = "Save Completed";
                }
                if (cmb.Id == "DeleteCompleted")
                {
                    if (!string.IsNullOrEmpty(this.txt_DeleteCompletedScript.Text))
                        cmb.Name = "Delete Completed (*)";
                    else cmb.Name = "Delete Completed";
                }
                if (cmb.Id == "Cancel")
                {
                    if (!string.IsNullOrEmpty(this.txt_CancelScript.Text))
                        cmb.Name = "Form Closing (*)";
                    else cmb.Name = "Form Closing";
                }
                if (cmb.Id == "FormDesignLoaded")
                {
                    if (!string.IsNullOrEmpty(this.txt_FormDesignLoadedScript.Text))
                        cmb.Name = "Form Design Loaded (*)";
                    else cmb.Name = "Form Design Loaded";
                }
                if (cmb.Id == "Includes")
                {
                    if (!string.IsNullOrEmpty(this.txt_Includes.Text))
                        cmb.Name = "Includes (*)";
                    else cmb.Name = "Includes";
                }
            }
        }

        /// <summary>
        /// Handler for the script text boxes. Every text change re-marks all seven labels, not just
        /// the edited one.
        /// </summary>
        private void txt_Script_TextChanged(object sender, TextChangedEventArgs e)
        {
            MarkScriptComboItems();
            
        }

        #endregion


        /// <summary>
        /// Rebuilds the calendar choices from the culture name typed in txt_Culture. Empty text
        /// clears and disables the combo box. An unknown culture makes the CultureInfo constructor
        /// throw; the error is shown in a dialog, and the combo box is left empty and disabled. On
        /// success the previously selected calendar is reselected if the new culture offers it.
        /// </summary>
        private void txt_Culture_LostFocus(object sender, RoutedEventArgs e)
        {
            if (!string.IsNullOrEmpty(this.txt_Culture.Text))
            {
                // Read before ItemsSource is set to null, because clearing the source also clears
                // the selection.
                string calValue = Utils.GetComboValue(this.cmb_Calendar.SelectedItem);

                this.cmb_Calendar.ItemsSource = null;
                this.cmb_Calendar.IsEnabled = false;
                try
                {
                   
                    CultureInfo c = new CultureInfo(this.txt_Culture.Text);
                    List<ComboItem> cals = new List<ComboItem>();
                    // The "-" entry stands for no calendar, which ApplyChanges stores as an empty
                    // string.
                    cals.Add(new ComboItem { Id = "-", Name = "-" });
                    foreach (System.Globalization.Calendar cal in c.OptionalCalendars)
                    {
                        ComboItem cmb = new ComboItem();
                        // The Calendar object is kept in Tag, and Id is set to the display name,
                        // so the value stored in the template is the name produced by
                        // Utils.GetCalendarName.
                        cmb.Tag = cal;
                        cmb.Name = Utils.GetCalendarName(cal);
                        cmb.Id = cmb.Name;
                        cals.Add(cmb);
                    }
                    // Sorted with ComboItemComparer, so "-" may not end up at index 0; the
                    // fallback below picks whatever item sorts first.
                    cals.Sort(new ComboItemComparer());
                    this.cmb_Calendar.ItemsSource = cals;
                    this.cmb_Calendar.DisplayMemberPath = "Name";
                    Utils.SetComboValue(this.cmb_Calendar, calValue, true);
                    if (this.cmb_Calendar.SelectedItem == null)
                        if (cals.Count > 0) this.cmb_Calendar.SelectedIndex = 0;
                    this.cmb_Calendar.IsEnabled = true;

                }
                catch (Exception x)
                {
                    DialogWindow.ShowErrorMessageBox(x.Message, "", FormTemplate.Localizer.GetTranslation("Generic_Error"), false);

                }
            }
            else
            {
                this.cmb_Calendar.ItemsSource = null;
                this.cmb_Calendar.IsEnabled = false;
            }
        }

        /// <summary>
        /// Shows a fixed help text about culture codes, reusing the error message box as a plain
        /// message dialog.
        /// </summary>
        private void bt_HelpCulture_Click(object sender, RoutedEventArgs e)
        {
string help="Define the required culture for your form.\n\n" +
"The value should be the culture code like :\n\n'ar-EG' for Arabic (Egypt), 'zh-TW' for Chinese (Taiwan), 'en-US' for English (United States), 'en-AU' for English (Australia) etc.\n\n" +
"If this option is left blank, then the default Regional Settings from the current user/web site is used.\n";
DialogWindow.ShowErrorMessageBox(help, "", "Help", false);
        }

        /// <summary>
        /// Opens a near-full-window editor for the visible script box. The visibility checks run in
        /// a fixed order and fall back to the validation box when none of the others is visible.
        /// </summary>
        private void bt_EditScript_Click(object sender, RoutedEventArgs e)
        {
            DialogWindow window = new DialogWindow();
            window.FontFamily = this.FontFamily;
            TextBox txt = this.txt_ValidationScript;
            if (this.txt_LoadCompletedScript.Visibility == Visibility.Visible) txt = this.txt_LoadCompletedScript;
            else if (this.txt_CancelScript.Visibility == Visibility.Visible) txt = this.txt_CancelScript;
            else if (this.txt_FormDesignLoadedScript.Visibility == Visibility.Visible) txt = this.txt_FormDesignLoadedScript;
            else if (this.txt_Includes.Visibility == Visibility.Visible) txt = this.txt_Includes;
            else if (this.txt_SaveCompletedScript.Visibility == Visibility.Visible) txt = this.txt_SaveCompletedScript;
            else if (this.txt_DeleteCompletedScript.Visibility == Visibility.Visible) txt = this.txt_DeleteCompletedScript;
            TextEditForm editor = new TextEditForm();
            editor.Init(txt.Text);
            editor.SetFontFamily("Courier New");
            // On OK, the target box is chosen again using the same visibility rules and receives
            // the editor's content, after which the dialog closes. Cancel just closes it and
            // leaves the text box unchanged.
            editor.OKClicked += (s2, e2) =>
            {
                txt = this.txt_ValidationScript;
                if (this.txt_LoadCompletedScript.Visibility == Visibility.Visible) txt = this.txt_LoadCompletedScript;
                else if (this.txt_CancelScript.Visibility == Visibility.Visible) txt = this.txt_CancelScript;
                else if (this.txt_FormDesignLoadedScript.Visibility == Visibility.Visible) txt = this.txt_FormDesignLoadedScript;
                else if (this.txt_Includes.Visibility == Visibility.Visible) txt = this.txt_Includes;
                else if (this.txt_SaveCompletedScript.Visibility == Visibility.Visible) txt = this.txt_SaveCompletedScript;
                else if (this.txt_DeleteCompletedScript.Visibility == Visibility.Visible) txt = this.txt_DeleteCompletedScript;
                
                txt.Text = editor.Content;
                window.Close();
            };
            editor.CloseClicked += (s2, e2) =>
            {
                window.Close();
            };
            // The dialog is 20 pixels smaller than the main window in each direction and centred
            // on it. For example, a 1200×800 main window gives a 1180×780 dialog placed at (10,
            // 10), since 1200/2 − 1180/2 = 10.
            Size s = new Size(Application.Current.MainWindow.ActualWidth - 20, Application.Current.MainWindow.ActualHeight - 20);

            Point p = new Point(Application.Current.MainWindow.ActualWidth / 2 - s.Width / 2,
                                Application.Current.MainWindow.ActualHeight / 2 - s.Height / 2);

            window.Init(editor, "Edit Value", p, s);
            window.ShowDialog(null);
        }

        /// <summary>
        /// Handler for the async checkboxes; it refreshes the help text for the current script.
        /// </summary>
        private void chk_Async_Checked(object sender, RoutedEventArgs e)
        {
            FixHelp();
        }
    }
}
