/*
 * Hosts a form that loads its layout template asynchronously and opens it in a run-time designer,
 * where the template can be edited and saved back. Start records the item context and asks a
 * CustomizationLoader for the template. On that loader's callback it assigns FormTemplate, calls
 * Init and clears the busy overlay; Init applies direction, localization and font, then opens the
 * designer through Design. Saving in the designer replaces FormTemplate with the designer's copy
 * and hands it to SaveFormTemplate, whose completion handler stores the returned customization id,
 * hides the designer and runs Init again. While logging is enabled, a log dialog shows Logger
 * messages until it is closed.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Browser;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Controls;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib;
using WSListInfo = BELRELIO.PowerForms.Lib.WSListInfo;
using BELRELIO.PowerForms.Lib.WSListInfo;
using BELRELIO.PowerForms.RunTimeDesign;

namespace BELRELIO.PowerForms
{
    [GuidAttribute("919B9CF7-F84F-462E-ADFE-E2A211E327D2")]
    public partial class DynamicForm : UserControl
    {
        /// <summary>
        /// Per-instance lock object held around the log-window setup in the constructor.
        /// </summary>
        protected object locker = new object();
        public Action SaveDelegate;
        public FormOpenDesignModes OpenDesignMode = FormOpenDesignModes.Default;
        public string ExcludedColumns = "";

        /// <summary>
        /// Created by the first Design call and reused afterwards, so its Save and Cancel handlers
        /// are attached only once.
        /// </summary>
        RunTimeDesigner runTimeDesigner = null;

        /// <summary>
        /// Reset to null by Start before each template load.
        /// </summary>
        public GenericListItem DataItem;

        /// <summary>
        /// Backing field for FormTemplate; assigning it directly skips the ParentForm
        /// back-reference that the property setter sets.
        /// </summary>
        internal FormTemplate _FormTemplate;

        internal string ID = "";
        internal int VersionNo;

        public FormTemplate FormTemplate
        {
            get {return _FormTemplate;}
            // Links the template back to this form; assigning null only clears the field.
            set
            {
                _FormTemplate = value; 
                if (_FormTemplate!=null)
                    _FormTemplate.ParentForm = this;
            }
        }

        /// <summary>
        /// Passed unchanged to CustomizationLoader.GetFormTemplate by Start as the customization to
        /// fetch.
        /// </summary>
        internal string CUSTOMIZATION_ID = "";

        internal List<FormSectionControl> SectionControls = new List<FormSectionControl>();

        public bool IgnoreFormSize;

        /// <summary>
        /// When this is empty, Init applies the template's localizer to the global one; when it is
        /// not, the global localizer is left alone. Start also passes it to the loader.
        /// </summary>
        public string ParentListName = "";

        public double DragOffsetX, DragOffsetY;
        public bool Dragging;
        public FrameworkElement DraggedItem;

        /// <summary>
        /// The content-type lookups below search this list and return null while it is null.
        /// </summary>
        protected WSListInfo.List List;
        /// <summary>
        /// Set by Start to the requested name or id, then overwritten with the selected content
        /// type's name once the template has loaded.
        /// </summary>
        protected string ContentTypeName;

        /// <summary>
        /// Non-null only while the log dialog is open; the dialog's close handler nulls it together
        /// with LogTextbox.
        /// </summary>
        DialogWindow LogWindow;
        TextBox LogTextbox;

        private string RootFolder;
        private bool IsNewFolder;
        /// <summary>
        /// Copied into the template each time the designer saves, so a redesigned template keeps
        /// the mode given to Start.
        /// </summary>
        private bool ViewMode = false;

        public DynamicForm()
        {
            InitializeComponent();

            lock (locker)
            {
                if (LogWindow == null)
                {
                    // The log window exists only when logging is on; the Logger subscription made
                    // here is removed again by the dialog's close handler.
                    if (LibrarySettings.LogMode)
                    { 
                        CreateLogWindow();
                        Logger.LogAdded += new Logger.LogAddedEventHandler(Logger_LogAdded);
                    }
                }
            }
            // Binding expressions in the markup resolve against this control's own members.
            this.DataContext = this;

            // On every layout pass, clamps the shared designer rectangle held in App so it fits
            // inside this control. Example: a control 800 wide with a designer 1000 wide at offset
            // 50 gives width 800 and offset 0. A control 800 wide with a designer 600 wide at
            // offset 300 keeps width 600 and moves the offset to 200, so the right edge lands at
            // 800.
            this.LayoutUpdated += (s, e) => 
            {
                double w = App.DesignerSize.Width;
                double h = App.DesignerSize.Height;

                double offx = App.DesignerOffset.X;
                double offy = App.DesignerOffset.Y;

                double newW = this.ActualWidth;
                double newH = this.ActualHeight;

                // A dimension larger than the control shrinks to the control's size, and its
                // offset resets to zero.
                if (newW < w)
                {
                    w = newW;
                    offx = 0;
                }
                if (newH < h)
                {
                    h = newH;
                    offy = 0;
                }

                App.DesignerSize = new Size(w, h);

                // Pulls the offset back so the far edge of the rectangle does not pass the
                // control's edge.
                if (offx + w > newW)
                    offx = newW - w;
                if (offy + h > newH)
                    offy = newH - h;

                App.DesignerOffset = new Point(offx, offy);
            };
        }

        /// <summary>
        /// Returns early when the state is unchanged, which avoids a needless layout pass.
        /// Otherwise it toggles the overlay and forces a synchronous layout pass.
        /// </summary>
        public void SetBusy(bool busy)
        {
            if (busyIndicator.IsBusy == busy)
                return;

            busyIndicator.IsBusy = busy;

            UpdateLayout();
        }

        /// <summary>
        /// Case-insensitive match on the content type name using US culture. Returns the first
        /// match, or null when there is no list, the name is null or empty, or nothing matches.
        /// </summary>
        private WSListInfo.ContentType GetContentTypeByName(string name)
        {
            if (List == null)
                return null;

            if (string.IsNullOrEmpty(name))
                return null;

            foreach(WSListInfo.ContentType ct in List.ContentTypes)
                if (ct.Name.ToLower(Localizer.CI_US) == name.ToLower(Localizer.CI_US))
                    return ct; 

            return null;
        }

        /// <summary>
        /// Same search as GetContentTypeByName, but it compares content type IDs.
        /// </summary>
        private WSListInfo.ContentType GetContentTypeById(string id)
        {
            if (List == null)
                return null;

            if (string.IsNullOrEmpty(id))
                return null;

            foreach(WSListInfo.ContentType ct in List.ContentTypes)
                if (ct.ID.ToLower(Localizer.CI_US) == id.ToLower(Localizer.CI_US))
                    return ct; 

            return null;
        }

        /// <summary>
        /// With no ContentTypeName set, returns the first folder content type. Otherwise returns
        /// the first folder type whose name or ID equals ContentTypeName, ignoring case. Non-folder
        /// types never match either way.
        /// </summary>
        private WSListInfo.ContentType GetFolderContentType()
        {
            if (List == null)
                return null;

            foreach (WSListInfo.ContentType ct in List.ContentTypes)
            {
                if (string.IsNullOrEmpty(this.ContentTypeName))
                {
                    if(ct.IsFolder)
                        return ct;
                }
                else
                {
                    if (ct.IsFolder && (ct.Name.ToLower(Localizer.CI_US) == this.ContentTypeName.ToLower(Localizer.CI_US)
                        || ct.ID.ToLower(Localizer.CI_US) == this.ContentTypeName.ToLower(Localizer.CI_US)
                        ))
                        return ct;
                }
            }

            return null;
        }

        /// <summary>
        /// Design rights need all three MossList permissions; a missing template or list counts as
        /// no rights.
        /// </summary>
        private bool UserCanDesignForm()
        {
            if (this.FormTemplate == null || this.FormTemplate.MossList == null)
                return false;

            return this.FormTemplate.MossList.UserCanUpdateConfList
                && this.FormTemplate.MossList.UserCanInsertConfList
                && this.FormTemplate.MossList.UserCanManage
                ;
        }

        #region START
        /// <summary>
        /// Starts an asynchronous load. The form stays busy until the loader raises
        /// CustomizationLoaded, and only that handler sets FormTemplate, runs Init and clears the
        /// overlay.
        /// </summary>
        public void Start(
            string _url,
            string _listName,
            string _ctidorname,
            string _id,
            int _versionNo,
            string _rootFolder,
            bool _isFolderInList,
            bool _viewMode)
        {
            SetBusy(true);

            Logger.Log(string.Format("Start. Url={0}, List={1}, ContentType={2}, Id={3}, VersionNo={4}, RootFolder={5}, NewFolder={6}, ViewMode={7}",
                    _url, _listName, _ctidorname, _id, _versionNo, _rootFolder, _isFolderInList, _viewMode));

            DataItem = null;
            ContentTypeName = _ctidorname;

            ID = _id;
            VersionNo = _versionNo;
            RootFolder = _rootFolder;
            IsNewFolder = _isFolderInList;
            ViewMode = _viewMode;

            // For a new folder the loader is asked for the Folder content type, while
            // ContentTypeName keeps the caller's value until the callback replaces it.
            if (IsNewFolder)
                _ctidorname = "Folder";

            // Each call uses a fresh loader whose handler captures this form, so every completed
            // load ends in its own Init.
            CustomizationLoader customizationLoader = new CustomizationLoader();
            customizationLoader.CustomizationLoaded += (s, e) =>
            {
                FormTemplate = e.Template;

                // Replaces the requested name or id with the resolved content type's name, so
                // later code sees a name even when an id was passed.
                ContentTypeName = e.Template.MossList.SelectedContentType.Name;

                Init();
                SetBusy(false);
            };

            customizationLoader.GetFormTemplate(_url, _listName, CUSTOMIZATION_ID, _id, _ctidorname, ParentListName, _viewMode);
        }
        #endregion

        #region FORM Design
        /// <summary>
        /// Requires FormTemplate to be set. It runs after each load and after each save, and every
        /// run subscribes to BusyChanged on the template current at that time.
        /// </summary>
        public void Init()
        {
            if (FormTemplate.RTL) this.FlowDirection = System.Windows.FlowDirection.RightToLeft;
            else this.FlowDirection = System.Windows.FlowDirection.LeftToRight;

            //set local values
            if (string.IsNullOrEmpty(ParentListName))
                FormTemplate.Localizer.ApplyToGlobalLocalizer();

            // A font name that cannot be applied is logged and replaced by Tahoma instead of
            // failing Init.
            if (!string.IsNullOrEmpty(FormTemplate.FontFamily))
            {
                try
                { this.FontFamily = new FontFamily(FormTemplate.FontFamily); }
                catch(Exception ex) 
                {
                    Logger.Log(string.Format("DynamicForm::Init Error setting Font. Exception : {0}", ex.Message));
                    this.FontFamily = new FontFamily("Tahoma");
                }
            }

            // Read after the template's localizer may have been applied globally, so the overlay
            // text follows the template's language.
            busyIndicator.BusyContent = Localizer.Instance.GetTranslation("BusyIndicator_PleaseWait");

            // The overlay follows the template's IsBusy result each time the template reports a
            // change.
            FormTemplate.BusyChanged += (s, e) =>
            {
                bool busy = (s as FormTemplate).IsBusy();
                SetBusy(busy);
            };

            Design();
        }

        /// <summary>
        /// Creates and wires the designer on first use, then shows it, loads the current template
        /// into it and plays the expand animation.
        /// </summary>
        private void Design()
        {
            if (runTimeDesigner == null)
            {
                runTimeDesigner = new RunTimeDesigner();
                runTimeDesigner.Name = "RunTimeDesigner";
                FormRoot.Children.Add(runTimeDesigner);

                // The designer's edited copy replaces FormTemplate, which re-links ParentForm
                // through the setter. The copy then gets this form's view mode and control-change
                // handlers and is persisted; the overlay stays on until SaveFormTemplate's
                // callback clears it.
                runTimeDesigner.SaveClicked += (s, e) =>
                {
                    SetBusy(true);

                    FormTemplate = runTimeDesigner.GetFormTemplate();
                    FormTemplate.ViewMode = this.ViewMode;

                    FormTemplate.AddControlChangedHandler();
                    SaveFormTemplate();
                };

                // Cancel closes the hosting browser window by evaluating script in the page.
                runTimeDesigner.CancelClicked += (s, e) =>
                {
                    HtmlPage.Window.Eval("window.close();");
                };
            }

            SetBusy(false);

            ShowDesigner(true);
            runTimeDesigner.Init(FormTemplate);
            ((Storyboard)Resources["story_ExpandDesigner"]).Begin(this);
        }

        /// <summary>
        /// Shows or hides the designer and RootCanvas together; the null check lets this run before
        /// the designer exists.
        /// </summary>
        private void ShowDesigner(bool show)
        {
            if (show)
            {
                if (runTimeDesigner != null)
                    runTimeDesigner.Visibility = System.Windows.Visibility.Visible;
                RootCanvas.Visibility = System.Windows.Visibility.Visible;
            }
            else
            {
                if (runTimeDesigner != null)
                    runTimeDesigner.Visibility = System.Windows.Visibility.Collapsed;
                RootCanvas.Visibility = System.Windows.Visibility.Collapsed;
            }

            UpdateLayout();
        }


        /// <summary>
        /// Reopens the designer, reusing the existing instance.
        /// </summary>
        private void bt_RunTimeDesign_Click(object sender, RoutedEventArgs e)
        {
            Design();
        }
        #endregion

        #region SAVE FormTemplate
        /// <summary>
        /// Persists FormTemplate asynchronously. Once it is saved, the new customization id is
        /// stored in the template so later saves carry it. The designer is then hidden and Init
        /// reapplies the template, which calls Design and shows the designer again.
        /// </summary>
        internal void SaveFormTemplate()
        {
            CustomizationLoader customizationLoader = new CustomizationLoader();
            customizationLoader.CustomizationsSaved += (s, e2) =>
            {
                Logger.Log(string.Format("CustomizationSaved. CustomizationId={0}", e2.Id));
                FormTemplate.CustomizationId = e2.Id;
                SetBusy(false);

                ShowDesigner(false);

                Init();
            };

            Logger.Log(string.Format("SaveCustomization. Id={0}, ContentType={1}, Condition={2}",
                FormTemplate.CustomizationId, ContentTypeName, FormTemplate.Condition));

            customizationLoader.Save(FormTemplate);
        }
        #endregion

        #region LOGGING
        /// <summary>
        /// Builds a 450 by 350 read-only log view with a Clear button and centers it on the main
        /// window. Example: a 1250 by 750 main window puts the dialog's corner at (400, 200).
        /// </summary>
        private void CreateLogWindow()
        {
            DialogWindow dw = new DialogWindow();
            LogWindow = dw;
            LogWindow.FontFamily = this.FontFamily;

            Grid content = new Grid();
            // The star row fills the space above a fixed 28-pixel row that holds the button.
            content.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Star) });
            content.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(28, GridUnitType.Pixel) });

            TextBox txt = new TextBox() { TextWrapping = TextWrapping.Wrap, AcceptsReturn = true, VerticalScrollBarVisibility = ScrollBarVisibility.Auto, IsReadOnly = true };
            txt.SetValue(Grid.RowProperty, 0);
            LogTextbox = txt;

            Button btn = new Button() { Content = "Clear", Width = 80, HorizontalAlignment = System.Windows.HorizontalAlignment.Right, Margin = new Thickness(1) };
            btn.SetValue(Grid.RowProperty, 1);
            btn.Click += (s2, e2) =>
            {
                txt.Text = "";
            };

            content.Children.Add(txt);
            content.Children.Add(btn);

            Size childWindowSize = new Size(450, 350);
            Point winPosition = new Point(
                (Application.Current.MainWindow.ActualWidth / 2) - (childWindowSize.Width / 2),
                (Application.Current.MainWindow.ActualHeight / 2) - (childWindowSize.Height / 2));

            dw.Init(content, "Log", winPosition, childWindowSize);
            // Closing the dialog unsubscribes from Logger and nulls both fields, so
            // Logger_LogAdded stops writing. Removing with a new delegate instance works because
            // delegates to the same method on the same target compare equal.
            dw.DialogClosed += (s3, e3) => { Logger.LogAdded -= new Logger.LogAddedEventHandler(Logger_LogAdded); LogWindow = null; LogTextbox = null; };

            dw.Show();
        }

        /// <summary>
        /// Appends each message prefixed with # on its own line, then moves the caret past the end
        /// of the text.
        /// </summary>
        private void Logger_LogAdded(string message)
        {
            if (LogWindow != null && LogTextbox != null)
            {
                LogTextbox.Text += "#" + message + "\n";
                LogTextbox.SelectionStart = LogTextbox.Text.Length;
            }
        }
        #endregion
    }
}
