/*
 * Converts form templates between the local object model used by the form controls and the
 * data-contract types sent to the PWFDataServices web service, and runs the service calls that
 * load, parse, list and save those templates. Each public operation builds its own SOAP client,
 * attaches a completion handler and starts an asynchronous call, so results always come back
 * through one of the class events rather than return values. Loaded templates pass through
 * GetLocalTemplateFromServerTemplate, which rebuilds parent links between tabs, sections and
 * controls. Templates sent out pass through GetServerTemplateFromLocalTemplate, which flattens
 * those links into IDs and leaves out controls marked NotSaved. One Save overload skips the web
 * service and writes a list item through DataLoader.
 */
using BELRELIO.PowerForms.Lib;
using System.Collections.Generic;
using BELRELIO.PowerForms.Lib.WSData;
using System.ServiceModel;
using BELRELIO.PowerForms.Core;
using System.Xml.Linq;
using BELRELIO.PowerForms.Controls;
using System;

namespace BELRELIO.PowerForms
{
	/// <summary>
	/// Keeps no state between calls apart from event subscriptions: every request gets a fresh
	/// client and handler, so the only thing shared across operations is the set of subscribers on
	/// the events below.
	/// </summary>
	public class CustomizationLoader
	{
		public int DefaultColumns = 2;
		public delegate void CustomizationLoadedEventHandler(object sender, CustomizationLoadedEventArgs e);
		/// <summary>
		/// Raised by both GetFormTemplate and ParseTemplateXML. The args carry either a converted
		/// local Template or an Error, never both, so a subscriber cannot tell which of the two
		/// methods produced a given event.
		/// </summary>
		public event CustomizationLoadedEventHandler CustomizationLoaded;

		public delegate void CustomizationsSavedEventHandler(object sender, CustomizationSavedEventArgs e);
		/// <summary>
		/// Raised by both Save overloads. On success Id holds the customization identifier, taken
		/// from the service reply or the list item, depending on the overload.
		/// </summary>
		public event CustomizationsSavedEventHandler CustomizationsSaved;

		public delegate void AllCustomizationsLoadedEventHandler(object sender, AllCustomizationsLoadedEventArgs e);
		/// <summary>
		/// Raised by LoadMulti. Customizations is passed on exactly as the service returned it,
		/// without conversion to local types.
		/// </summary>
		public event AllCustomizationsLoadedEventHandler AllCustomizationsLoaded;

		public delegate void GetFormDesignXMLEventHandler(object sender, StringResultEventArgs e);
		/// <summary>
		/// Raised by GetFormDesignXML. Result is the service's string, or an empty string when
		/// Error is set.
		/// </summary>
		public event GetFormDesignXMLEventHandler GetFormDesignXMLCompleted;

		public CustomizationLoader()
		{
		}

		/// <summary>
		/// Starts an asynchronous fetch and returns at once; the outcome arrives later through
		/// CustomizationLoaded by way of GetFormTemplateCompleted. The configuration list URL and
		/// name from App go to the service ahead of the caller's arguments.
		/// </summary>
		public void GetFormTemplate(string url, string listName, string customizationId, string itemId, string contentTypeIdOrName, string parentListName, bool viewMode)
		{
			string wsURL = LibrarySettings.WebServicesUrl + "/PWFDataServices.asmx";
			DataServicesSoapClient s = new DataServicesSoapClient();
			// Replaces the endpoint address from the client's default configuration with the one
			// built from LibrarySettings.WebServicesUrl. The binding and URL then go to
			// Utils.FixServiceProtocol before any request is sent.
			s.Endpoint.Address = new EndpointAddress(wsURL);
			Utils.FixServiceProtocol(s.Endpoint.Binding, wsURL);

			// The handler is attached before the async call starts so the completion cannot fire
			// with nobody listening.
			s.GetFormDesignInXMlCompleted += new EventHandler<GetFormDesignInXMlCompletedEventArgs>(GetFormTemplateCompleted);
			// A null parentListName is sent as an empty string; every other argument is passed
			// through unchanged.
			s.GetFormDesignInXMlAsync(App.ConfigurationListUrl, App.ConfigurationListName, url, listName, contentTypeIdOrName, itemId, customizationId, parentListName ?? "", viewMode);
		}

		/// <summary>
		/// Handles three outcomes in order: a transport or SOAP failure, an error message reported
		/// by the service in its result, and a successful template. Each outcome raises
		/// CustomizationLoaded once and only if it has subscribers.
		/// </summary>
		private void GetFormTemplateCompleted(object sender, GetFormDesignInXMlCompletedEventArgs e)
		{
			FormTemplate template = null;
			// Checked first because e.Result must not be read when the call itself failed.
			if (e.Error != null)
			{
				if (CustomizationLoaded != null)
				{
					CustomizationLoaded(this, new CustomizationLoadedEventArgs() { Error = e.Error });
				}
				return;
			}
			// A service-side failure arrives as text in the result rather than as an exception, so
			// it is wrapped in a new Exception to give subscribers one error shape.
			if (!string.IsNullOrEmpty(e.Result.ErrorMessage))
			{
				if (CustomizationLoaded != null)
				{
					CustomizationLoaded(this, new CustomizationLoadedEventArgs() { Error = new Exception(e.Result.ErrorMessage) });
				}
				return;
			}
			// Conversion runs before the subscriber check, so it happens even when nobody listens
			// to CustomizationLoaded.
			template = GetLocalTemplateFromServerTemplate(e.Result.Template);
			if (CustomizationLoaded != null)
			{
				CustomizationLoaded(this, new CustomizationLoadedEventArgs()
				{
					Template = template
				});
			}
		}

		/// <summary>
		/// Builds a local FormTemplate in two passes: tabs with their tab sections and sections
		/// first, then controls. The order matters because each control finds its section through
		/// template.GetSectionById, which can only match sections already added to
		/// template.Sections in the first pass. Parent references (section to tab, control to
		/// template, section and tab) are set here and are not present in the server types.
		/// </summary>
		public FormTemplate GetLocalTemplateFromServerTemplate(Lib.WSData.FormTemplate t)
		{
			FormTemplate template = new FormTemplate();
			foreach (BELRELIO.PowerForms.Lib.WSData.FormTab tab in t.Tabs)
			{
				FormTab ft = new FormTab()
				{
					ID = tab.ID,
					Header = tab.Header,
					LazyLoading = tab.LazyLoading
				};
				template.Tabs.Add(ft);

				// A tab with no tab sections gets one default TabSection, so every local tab has
				// at least one and the fallback below always has an element at index 0.
				if (tab.TabSections == null || tab.TabSections.Length == 0)
				{
					ft.TabSections.Add(new TabSection());
				}
				else
				{
					foreach (Lib.WSData.TabSection tabsection in tab.TabSections)
					{
						TabSection ts = new TabSection() 
						{ ID = tabsection.ID, GridRow = tabsection.GridRow, GridColumn = tabsection.GridColumn, GridRowSpan = tabsection.GridRowSpan, GridColumnSpan = tabsection.GridColumnSpan };
						ft.TabSections.Add(ts);
					}
				}

				// Each server section is copied and linked back to its local tab through ParentTab
				// in the initializer.
				foreach (Lib.WSData.FormSection formsection in tab.Sections)
				{
					FormSection fs = new FormSection()
					{
						BackColor = formsection.BackColor,
						BorderColor = formsection.BorderColor,
						BorderWidth = formsection.BorderWidth,
						Collapsing = formsection.Collapsing,
						Columns = formsection.Columns,
						ColumnWidths = formsection.ColumnWidths,
						CornerRadius = formsection.CornerRadius,
						Header = formsection.Header,
						InnerTab = formsection.InnerTab,
						ID = formsection.ID,
						IsCollapsed = formsection.IsCollapsed,
						ShowBorder = formsection.ShowBorder,
						ParentTab = ft,
						Key = formsection.Key,
						ParentTabSection = formsection.ParentTabSection
					};

					// A section without a ParentTabSection is placed in the tab's first tab
					// section. For example, a tab sent with no TabSections gets one default
					// TabSection, and each of its sections with an empty ParentTabSection takes
					// that TabSection's ID.
					if (string.IsNullOrEmpty(fs.ParentTabSection))
					{
						fs.ParentTabSection = ft.TabSections[0].ID;
					}

					ft.Sections.Add(fs);
					// Added both under its tab and to the template's flat Sections list; the flat
					// list is what the control pass searches by ID.
					template.Sections.Add(fs);
				}
			}

			foreach (BELRELIO.PowerForms.Lib.WSData.FormControl formControl in t.Controls)
			{
				// The server's Section string becomes SectionId here; the actual ParentSection
				// object is resolved after the initializer.
				FormControl control = new FormControl()
				{
					NotSaved = formControl.NotSaved,
					AnchorId = formControl.AnchorId,
					BackColor = formControl.BackColor,
					BDCEntityName = formControl.BDCEntityName,
					BDCFieldName = formControl.BDCFieldName,
					BDCInstance = formControl.BDCInstance,
					BDCRelatedField = formControl.BDCRelatedField,
					BDCEntityNamespace = formControl.BDCEntityNamespace,
					CalculateForNewItemsOnly = formControl.CalculateForNewItemsOnly,
					CalculationFormula = formControl.CalculationFormula,
					CellBackColor = formControl.CellBackColor,
					ControlType = formControl.ControlType,
					DateTime_ShowTimePortion = formControl.DateTime_ShowTimePortion,
					DefaultValue = formControl.DefaultValue,
					Detail_ListQueryName = formControl.Detail_ListQueryName,
					EnabledFormula = formControl.EnabledFormula,
					ExtraConfiguration = formControl.ExtraConfiguration,
					FontBold = formControl.FontBold,
					FontItalics = formControl.FontItalics,
					FontSize = formControl.FontSize,
					ForeColor = formControl.ForeColor,
					GridColumn = formControl.GridColumn,
					GridColumnSpan = formControl.GridColumnSpan,
					GridRow = formControl.GridRow,
					GridRowSpan = formControl.GridRowSpan,
					HAlignment = formControl.HAlignment,
					Height = formControl.Height,
					HyperlinkFormat = formControl.HyperlinkFormat,
					IsCalculated = formControl.IsCalculated,
					IsEnabled = formControl.IsEnabled,
					IsEnabledOnEdit = formControl.IsEnabledOnEdit,
					IsHidden = formControl.IsHidden,
					IsPathRendered = formControl.IsPathRendered,
					IsRequired = formControl.IsRequired,
					IsTaxonomyKeyword = formControl.IsTaxonomyKeyword,
					TermsForTagging = formControl.TermsForTagging,
					LabelForControl = formControl.LabelForControl,
					ListProperty = formControl.ListProperty,
					Lookup_AllowUserDefinedChoice = formControl.Lookup_AllowUserDefinedChoice,
					Lookup_ConstraintQueryType = formControl.Lookup_ConstraintQueryType,
					Lookup_ConstraintSourceFieldName = formControl.Lookup_ConstraintSourceFieldName,
					Lookup_ConstraintTargetFieldName = formControl.Lookup_ConstraintTargetFieldName,
					Lookup_DisplayFieldName = formControl.Lookup_DisplayFieldName,
					Lookup_Entity = formControl.Lookup_Entity,
					Lookup_ListId = formControl.Lookup_ListId,
					Lookup_ListQuery = formControl.Lookup_ListQuery,
					Lookup_PreloadData = formControl.Lookup_PreloadData,
					Lookup_SQLQuery = formControl.Lookup_SQLQuery,
					Lookup_StaticValuesDefinition = formControl.Lookup_StaticValuesDefinition,
					Lookup_Url = formControl.Lookup_Url,
					Lookup_ValueFieldName = formControl.Lookup_ValueFieldName,
					Lookup_ViewId = formControl.Lookup_ViewId,
					Lookup_WebService = formControl.Lookup_WebService,
					Margin = formControl.Margin,
					Name = formControl.Name,
					People_AllowPeopleSelectionOnly = formControl.People_AllowPeopleSelectionOnly,
					People_FieldToShow = formControl.People_FieldToShow,
					People_SpecificGroupToSelectFrom = formControl.People_SpecificGroupToSelectFrom,
					SectionId = formControl.Section,
					TargetFieldName = formControl.TargetFieldName,
					TaxonomyHiddenFieldId = formControl.TaxonomyHiddenFieldId,
					TermSetId = formControl.TermSetId,
					TextMode = formControl.TextMode,
					TextMultiLine = formControl.TextMultiLine,
					VAlignment = formControl.VAlignment,
					Value = formControl.Value,
					Value_ListQueryField = formControl.Value_ListQueryField,
					Value_PostUrl = formControl.Value_PostUrl,
					Value_SQLQuery = formControl.Value_SQLQuery,
					Value_SQLQueryField = formControl.Value_SQLQueryField,
					Value_WebServiceField = formControl.Value_WebServiceField,
					Value_WebServiceName = formControl.Value_WebServiceName,
					ValueChangeScript = formControl.ValueChangeScript,
					VisibilityFormula = formControl.VisibilityFormula,
					Width = formControl.Width
				};

				// Lookup_Criteria always ends up as an array, empty when the server sent none, so
				// later code can iterate it without a null check.
				List<PowerForms.Core.SearchSpec> criteria = new List<PowerForms.Core.SearchSpec>();
				if (formControl.Lookup_Criteria != null)
				{
					foreach (Lib.WSData.SearchSpec ss in formControl.Lookup_Criteria)
					{
						PowerForms.Core.SearchSpec spec = Utils.GetLocalSearchSpecFromServerSearchSpec(ss);
						criteria.Add(spec);
					}
				}
				
				control.Lookup_Criteria = criteria.ToArray();

				control.ParentTemplate = template;
				// A control whose Section is empty, or names a section that GetSectionById does
				// not find, keeps no ParentSection or ParentTab but is still added to
				// template.Controls below.
				if (!string.IsNullOrEmpty(formControl.Section))
				{
					control.ParentSection = template.GetSectionById(formControl.Section);
					if (control.ParentSection != null)
					{
						control.ParentTab = control.ParentSection.ParentTab;
						// Registering the control with its section lets section-level code reach
						// its controls without scanning template.Controls.
						control.ParentSection.Controls.Add(control);
					}
				}
				template.Controls.Add(control);
			}

			// Template-level settings are copied one for one; no value is transformed.
			template.ShowProgressForm = t.ShowProgressForm;
			template.TabAnimation = t.TabAnimation;
			template.AllowDelete = t.AllowDelete;
			template.AllowNew = t.AllowNew;
			template.AsyncValidation = t.AsyncValidation;
			template.AsyncLoadCompleted = t.AsyncLoadCompleted;
			template.AsyncSaveCompleted = t.AsyncSaveCompleted;
			template.AsyncDeleteCompleted = t.AsyncDeleteCompleted;
			template.Calendar = t.Calendar;
			template.CancelScript = t.CancelScript;
			template.FormDesignLoadedScript = t.FormDesignLoadedScript;
			template.Condition = t.Condition;
			template.ContentType = t.ContentType;
			template.Culture = t.Culture;
			template.CustomizationId = t.CustomizationId;
			template.FontFamily = t.FontFamily;
			template.FontSize = t.FontSize;
			template.HAlign = t.HAlign;
			template.Header = t.Header;
			template.Height = t.Height;
			template.HelpPage = t.HelpPage;
			// When the server sends no Icons, template.Icons keeps whatever the FormTemplate
			// constructor gave it.
			if (t.Icons != null)
			{
				foreach (Lib.WSData.ListItemValue lp in t.Icons)
				{
					template.Icons.Add(new FieldValue(lp.Name, lp.Value));
				}
			}

			// Each list query is rebuilt with its own local Criteria, converted through Lib.Utils
			// one search spec at a time.
			if (t.ListQueries != null)
			{
				foreach (Lib.WSData.ListQuery lq in t.ListQueries)
				{
					PowerForms.Core.ListQuery query = new PowerForms.Core.ListQuery();
					query.AttributeHeaders.AddRange(lq.AttributeHeaders);
					query.Attributes.AddRange(lq.Attributes);
					if (lq.Criteria != null)
					{
						foreach (Lib.WSData.SearchSpec ss in lq.Criteria)
						{
							query.Criteria.Add(Lib.Utils.GetLocalSearchSpecFromServerSearchSpec(ss));
						}
					}
					query.Entity = lq.Entity;
					query.FieldsAsValues = lq.FieldsAsValues;
					query.GroupByFields.AddRange(lq.GroupByFields);
					query.ListId = lq.ListId;
					query.Name = lq.Name;
					query.SortAscending = lq.SortAscending;
					query.SortField = lq.SortField;
					query.SummaryFields.AddRange(lq.SummaryFields);
					query.Url = lq.Url;
					query.ViewId = lq.ViewId;
					query.MaxRows = lq.MaxRows;
					template.ListQueries.Add(query);
				}
			}

			template.ListTitle = t.ListTitle;
			template.LoadCompletedScript = t.LoadCompletedScript;
			template.SaveCompletedScript = t.SaveCompletedScript;
			template.DeleteCompletedScript = t.DeleteCompletedScript;
			template.LocalizationsUrl = t.LocalizationsUrl;
			template.MarkRequiredFields = t.MarkRequiredFields;
			template.Metadata = t.Metadata;
			template.MossList = t.MossList;
			template.PrintCaption = t.PrintCaption;
			template.PrintControls = t.PrintControls;
			template.PrintHeaders = t.PrintHeaders;
			template.PrintTemplate = t.PrintTemplate;
			template.RequiredFieldBorderColor = t.RequiredFieldBorderColor;
			template.RTL = t.RTL;
			template.Includes = t.Includes;
			template.SaveLocalizations = t.SaveLocalizations;
			template.ShowAttachments = t.ShowAttachments;
			template.ShowCancelButton = t.ShowCancelButton;
			template.ShowHeader = t.ShowHeader;
			template.ShowPrint = t.ShowPrint;
			template.ShowAlertMe = t.ShowAlertMe;
			template.ShowSaveAndExitButton = t.ShowSaveAndExitButton;
			template.ShowSaveButton = t.ShowSaveButton;
			template.ShowToolbar = t.ShowToolbar;
			template.ShowUserLoginName = t.ShowUserLoginName;
			template.PFVersion = t.PFVersion;

			// SQL queries and their parameters are copied field by field; a null Parameters array
			// leaves the local Parameters collection as constructed.
			if (t.SQLQueries != null)
			{
				foreach (Lib.WSData.SQLQuery sq in t.SQLQueries)
				{
					PowerForms.Core.SQLQuery query = new PowerForms.Core.SQLQuery();
					query.ListId = sq.ListId;
					query.Name = sq.Name;
					if (sq.Parameters != null)
					{
						foreach (Lib.WSData.SQLQueryParameter sqp in sq.Parameters)
						{
							query.Parameters.Add(new BELRELIO.PowerForms.Core.SQLQueryParameter()
							{
								Name = sqp.Name,
								Type = sqp.Type,
								Value = sqp.Value
							});
						}
					}
					query.Query = sq.Query;
					query.Url = sq.Url;
					template.SQLQueries.Add(query);
				}
			}

			template.ToolbarImageOnly = t.ToolbarImageOnly;
			template.ToolbarPosition = t.ToolbarPosition;
			template.ToolbarTooltips = t.ToolbarTooltips;
			// Translations become FieldValue entries with the same Name and Value pairs.
			if (t.Translations != null)
			{
				foreach (Lib.WSData.ListItemValue li in t.Translations)
				{
					template.Translations.Add(new FieldValue()
					{
						Name = li.Name,
						Value = li.Value
					});
				}
			}

			template.ValidateScript = t.ValidateScript;

			// Each web service call's attribute lists, headers and parameters are copied only when
			// present on the server object.
			if (t.WebServiceCalls != null)
			{
				foreach (Lib.WSData.WebServiceCall ws in t.WebServiceCalls)
				{
					PowerForms.Core.WebServiceCall call = new PowerForms.Core.WebServiceCall();
					call.HandleNamespaces = ws.HandleNamespaces;
					call.StoredCredentials = ws.StoredCredentials;
					call.MethodName = ws.MethodName;
					call.Name = ws.Name;
					if (ws.Attributes != null)
					{
						call.Attributes.AddRange(ws.Attributes);
					}
					if (ws.AttributeHeaders != null)
					{
						call.AttributeHeaders.AddRange(ws.AttributeHeaders);
					}
					if (ws.Headers != null)
					{
						foreach (Lib.WSData.ListItemValue lp in ws.Headers)
						{
							call.Headers.Add(new FieldValue(lp.Name, lp.Value));
						}
					}
					if (ws.Parameters != null)
					{
						foreach (Lib.WSData.ListItemValue lp in ws.Parameters)
						{
							call.Parameters.Add(new FieldValue(lp.Name, lp.Value));
						}
					}
					call.Url = ws.Url;
					call.XML = ws.XML;
					call.XmlNs = ws.XmlNs;
					call.XPathQuery = ws.XPathQuery;
					template.WebServiceCalls.Add(call);
				}
			}

			template.Width = t.Width;
			return template;
		}

		/// <summary>
		/// Reverses GetLocalTemplateFromServerTemplate for sending to the service: nested
		/// collections become arrays, parent object links are dropped, and sections and tab
		/// sections stay nested under their tab. Controls flagged NotSaved are left out entirely.
		/// </summary>
		public Lib.WSData.FormTemplate GetServerTemplateFromLocalTemplate(FormTemplate t)
		{
			Lib.WSData.FormTemplate template = new Lib.WSData.FormTemplate();
			List<BELRELIO.PowerForms.Lib.WSData.FormTab> tabs = new List<BELRELIO.PowerForms.Lib.WSData.FormTab>();
			foreach (FormTab tab in t.Tabs)
			{
				BELRELIO.PowerForms.Lib.WSData.FormTab ft = new BELRELIO.PowerForms.Lib.WSData.FormTab()
				{
					ID = tab.ID,
					Header = tab.Header,
					LazyLoading = tab.LazyLoading
				};
				tabs.Add(ft);

				// Tab sections are copied as they are; no default tab section is added here,
				// unlike on the load side.
				List<BELRELIO.PowerForms.Lib.WSData.TabSection> tsa = new List<BELRELIO.PowerForms.Lib.WSData.TabSection>();
				foreach (TabSection tab2 in tab.TabSections)
				{
					BELRELIO.PowerForms.Lib.WSData.TabSection ts = new BELRELIO.PowerForms.Lib.WSData.TabSection()
					{
						ID = tab2.ID,
						GridRow = tab2.GridRow,
						GridColumn = tab2.GridColumn,
						GridRowSpan = tab2.GridRowSpan,
						GridColumnSpan = tab2.GridColumnSpan
					};
					tsa.Add(ts);
				}
				ft.TabSections = tsa.ToArray();

				List<Lib.WSData.FormSection> sections = new List<Lib.WSData.FormSection>();
				// ParentTab is not sent; the link survives only through the section's place under
				// ft and its ParentTabSection ID.
				foreach (FormSection formsection in tab.Sections)
				{
					Lib.WSData.FormSection fs = new Lib.WSData.FormSection()
					{
						BackColor = formsection.BackColor,
						BorderColor = formsection.BorderColor,
						BorderWidth = formsection.BorderWidth,
						Collapsing = formsection.Collapsing,
						Columns = formsection.Columns,
						ColumnWidths = formsection.ColumnWidths,
						CornerRadius = formsection.CornerRadius,
						Header = formsection.Header,
						InnerTab = formsection.InnerTab,
						ID = formsection.ID,
						IsCollapsed = formsection.IsCollapsed,
						ShowBorder = formsection.ShowBorder,
						Key = formsection.Key,
						ParentTabSection = formsection.ParentTabSection
					};
					sections.Add(fs);
				}
				ft.Sections = sections.ToArray();
			}
			template.Tabs = tabs.ToArray();

			List<Lib.WSData.FormControl> controls2 = new List<BELRELIO.PowerForms.Lib.WSData.FormControl>();
			foreach (FormControl control in t.Controls)
			{
				// Only controls with NotSaved false are sent, so the NotSaved value copied below
				// is always false. For example, three local controls with one flagged NotSaved
				// produce a Controls array of two.
				if (!control.NotSaved)
				{
					BELRELIO.PowerForms.Lib.WSData.FormControl formControl = new BELRELIO.PowerForms.Lib.WSData.FormControl()
					{
						NotSaved = control.NotSaved,
						AnchorId = control.AnchorId,
						BackColor = control.BackColor,
						BDCEntityName = control.BDCEntityName,
						BDCFieldName = control.BDCFieldName,
						BDCInstance = control.BDCInstance,
						BDCEntityNamespace = control.BDCEntityNamespace,
						BDCRelatedField = control.BDCRelatedField,
						CalculateForNewItemsOnly = control.CalculateForNewItemsOnly,
						CalculationFormula = control.CalculationFormula,
						CellBackColor = control.CellBackColor,
						ControlType = control.ControlType,
						DateTime_ShowTimePortion = control.DateTime_ShowTimePortion,
						DefaultValue = control.DefaultValue,
						Detail_ListQueryName = control.Detail_ListQueryName,
						EnabledFormula = control.EnabledFormula,
						ExtraConfiguration = control.ExtraConfiguration,
						FontBold = control.FontBold,
						FontItalics = control.FontItalics,
						FontSize = control.FontSize,
						ForeColor = control.ForeColor,
						GridColumn = control.GridColumn,
						GridColumnSpan = control.GridColumnSpan,
						GridRow = control.GridRow,
						GridRowSpan = control.GridRowSpan,
						HAlignment = control.HAlignment,
						Height = control.Height,
						HyperlinkFormat = control.HyperlinkFormat,
						IsCalculated = control.IsCalculated,
						IsEnabled = control.IsEnabled,
						IsEnabledOnEdit = control.IsEnabledOnEdit,
						IsHidden = control.IsHidden,
						IsPathRendered = control.IsPathRendered,
						IsRequired = control.IsRequired,
						IsTaxonomyKeyword = control.IsTaxonomyKeyword,
						TermsForTagging = control.TermsForTagging,
						LabelForControl = control.LabelForControl,
						ListProperty = control.ListProperty,
						Lookup_AllowUserDefinedChoice = control.Lookup_AllowUserDefinedChoice,
						Lookup_ConstraintQueryType = control.Lookup_ConstraintQueryType,
						Lookup_ConstraintSourceFieldName = control.Lookup_ConstraintSourceFieldName,
						Lookup_ConstraintTargetFieldName = control.Lookup_ConstraintTargetFieldName,
						Lookup_DisplayFieldName = control.Lookup_DisplayFieldName,
						Lookup_Entity = control.Lookup_Entity,
						Lookup_ListId = control.Lookup_ListId,
						Lookup_ListQuery = control.Lookup_ListQuery,
						Lookup_PreloadData = control.Lookup_PreloadData,
						Lookup_SQLQuery = control.Lookup_SQLQuery,
						Lookup_StaticValuesDefinition = control.Lookup_StaticValuesDefinition,
						Lookup_Url = control.Lookup_Url,
						Lookup_ValueFieldName = control.Lookup_ValueFieldName,
						Lookup_ViewId = control.Lookup_ViewId,
						Lookup_WebService = control.Lookup_WebService,
						Margin = control.Margin,
						Name = control.Name,
						People_AllowPeopleSelectionOnly = control.People_AllowPeopleSelectionOnly,
						People_FieldToShow = control.People_FieldToShow,
						People_SpecificGroupToSelectFrom = control.People_SpecificGroupToSelectFrom,
						Section = control.SectionId,
						TargetFieldName = control.TargetFieldName,
						TaxonomyHiddenFieldId = control.TaxonomyHiddenFieldId,
						TermSetId = control.TermSetId,
						TextMode = control.TextMode,
						TextMultiLine = control.TextMultiLine,
						VAlignment = control.VAlignment,
						Value = control.Value,
						Value_ListQueryField = control.Value_ListQueryField,
						Value_PostUrl = control.Value_PostUrl,
						Value_SQLQuery = control.Value_SQLQuery,
						Value_SQLQueryField = control.Value_SQLQueryField,
						Value_WebServiceField = control.Value_WebServiceField,
						Value_WebServiceName = control.Value_WebServiceName,
						ValueChangeScript = control.ValueChangeScript,
						VisibilityFormula = control.VisibilityFormula,
						Width = control.Width
					};
					// As on the load side, Lookup_Criteria is always sent as an array, empty when
					// the local control has none.
					List<Lib.WSData.SearchSpec> criteria = new List<Lib.WSData.SearchSpec>();
					if (control.Lookup_Criteria != null)
					{
						foreach (PowerForms.Core.SearchSpec ss in control.Lookup_Criteria)
						{
							Lib.WSData.SearchSpec spec = Utils.GetServerSearchSpecFromSearchSpec(ss);
							criteria.Add(spec);
						}
					}

					formControl.Lookup_Criteria = criteria.ToArray();
					controls2.Add(formControl);
				}
			}
			template.Controls = controls2.ToArray();
			template.ShowProgressForm = t.ShowProgressForm;
			template.TabAnimation = t.TabAnimation;
			template.AllowDelete = t.AllowDelete;
			template.AllowNew = t.AllowNew;
			template.AsyncValidation = t.AsyncValidation;
			template.AsyncLoadCompleted = t.AsyncLoadCompleted;
			template.AsyncSaveCompleted = t.AsyncSaveCompleted;
			template.AsyncDeleteCompleted = t.AsyncDeleteCompleted;
			template.Calendar = t.Calendar;
			template.CancelScript = t.CancelScript;
			template.FormDesignLoadedScript = t.FormDesignLoadedScript;
			template.Condition = t.Condition;
			template.ContentType = t.ContentType;
			template.Culture = t.Culture;
			template.CustomizationId = t.CustomizationId;
			template.FontFamily = t.FontFamily;
			template.FontSize = t.FontSize;
			template.HAlign = t.HAlign;
			template.Header = t.Header;
			template.Height = t.Height;
			template.HelpPage = t.HelpPage;
			// Icons is always assigned, as an empty array when the local list is null.
			List<BELRELIO.PowerForms.Lib.WSData.ListItemValue> icons = new List<BELRELIO.PowerForms.Lib.WSData.ListItemValue>();
			if (t.Icons != null)
			{
				foreach (FieldValue lp in t.Icons)
				{
					icons.Add(new BELRELIO.PowerForms.Lib.WSData.ListItemValue()
					{
						Name = lp.Name,
						Value = lp.Value
					});
				}
			}
			template.Icons = icons.ToArray();

			// Unlike Icons, ListQueries is assigned only when the local list is non-null;
			// otherwise the server object keeps the value it was created with.
			if (t.ListQueries != null)
			{
				List<BELRELIO.PowerForms.Lib.WSData.ListQuery> queries = new List<BELRELIO.PowerForms.Lib.WSData.ListQuery>();
				foreach (PowerForms.Core.ListQuery lq in t.ListQueries)
				{
					BELRELIO.PowerForms.Lib.WSData.ListQuery query = new BELRELIO.PowerForms.Lib.WSData.ListQuery();
					query.AttributeHeaders = lq.AttributeHeaders.ToArray();
					query.Attributes = lq.Attributes.ToArray();
					List<Lib.WSData.SearchSpec> criteria = new List<Lib.WSData.SearchSpec>();
					if (lq.Criteria != null)
					{
						foreach (PowerForms.Core.SearchSpec ss in lq.Criteria)
						{
							criteria.Add(Utils.GetServerSearchSpecFromSearchSpec(ss));
						}
					}
					query.Criteria = criteria.ToArray();
					query.Entity = lq.Entity;
					query.FieldsAsValues = lq.FieldsAsValues;
					query.GroupByFields = lq.GroupByFields.ToArray();
					query.ListId = lq.ListId;
					query.Name = lq.Name;
					query.SortAscending = lq.SortAscending;
					query.SortField = lq.SortField;
					query.SummaryFields = lq.SummaryFields.ToArray();
					query.Url = lq.Url;
					query.ViewId = lq.ViewId;
					query.MaxRows = lq.MaxRows;
					queries.Add(query);
				}
				template.ListQueries = queries.ToArray();
			}

			template.ListTitle = t.ListTitle;
			template.LoadCompletedScript = t.LoadCompletedScript;
			template.SaveCompletedScript = t.SaveCompletedScript;
			template.DeleteCompletedScript = t.DeleteCompletedScript;
			template.LocalizationsUrl = t.LocalizationsUrl;
			template.MarkRequiredFields = t.MarkRequiredFields;
			template.Metadata = t.Metadata;
			template.MossList = t.MossList;
			template.PrintCaption = t.PrintCaption;
			template.PrintControls = t.PrintControls;
			template.PrintHeaders = t.PrintHeaders;
			template.PrintTemplate = t.PrintTemplate;
			template.RequiredFieldBorderColor = t.RequiredFieldBorderColor;
			template.RTL = t.RTL;
			template.Includes = t.Includes;
			template.SaveLocalizations = t.SaveLocalizations;
			template.ShowAttachments = t.ShowAttachments;
			template.ShowCancelButton = t.ShowCancelButton;
			template.ShowHeader = t.ShowHeader;
			template.ShowPrint = t.ShowPrint;
			template.ShowAlertMe = t.ShowAlertMe;
			template.ShowSaveAndExitButton = t.ShowSaveAndExitButton;
			template.ShowSaveButton = t.ShowSaveButton;
			template.ShowToolbar = t.ShowToolbar;
			template.ShowUserLoginName = t.ShowUserLoginName;
			template.PFVersion = t.PFVersion;

			if (t.SQLQueries != null)
			{
				List<BELRELIO.PowerForms.Lib.WSData.SQLQuery> queries = new List<BELRELIO.PowerForms.Lib.WSData.SQLQuery>();
				foreach (PowerForms.Core.SQLQuery sq in t.SQLQueries)
				{
					BELRELIO.PowerForms.Lib.WSData.SQLQuery query = new BELRELIO.PowerForms.Lib.WSData.SQLQuery();
					query.ListId = sq.ListId;
					query.Name = sq.Name;
					// Parameters is assigned only when the local query has a parameter list.
					if (sq.Parameters != null)
					{
						List<BELRELIO.PowerForms.Lib.WSData.SQLQueryParameter> parameters = new List<BELRELIO.PowerForms.Lib.WSData.SQLQueryParameter>();
						foreach (BELRELIO.PowerForms.Core.SQLQueryParameter sqp in sq.Parameters)
						{
							parameters.Add(new BELRELIO.PowerForms.Lib.WSData.SQLQueryParameter()
							{
								Name = sqp.Name,
								Type = sqp.Type,
								Value = sqp.Value
							});
						}
						query.Parameters = parameters.ToArray();
					}
					query.Query = sq.Query;
					query.Url = sq.Url;
					queries.Add(query);
				}
				template.SQLQueries = queries.ToArray();
			}

			template.ToolbarImageOnly = t.ToolbarImageOnly;
			template.ToolbarPosition = t.ToolbarPosition;
			template.ToolbarTooltips = t.ToolbarTooltips;
			// Translations follows the same rule as ListQueries: assigned only when the local list
			// is non-null.
			if (t.Translations != null)
			{
				List<BELRELIO.PowerForms.Lib.WSData.ListItemValue> translations = new List<BELRELIO.PowerForms.Lib.WSData.ListItemValue>();
				foreach (FieldValue li in t.Translations)
				{
					translations.Add(new BELRELIO.PowerForms.Lib.WSData.ListItemValue()
					{
						Name = li.Name,
						Value = li.Value
					});
				}
				template.Translations = translations.ToArray();
			}

			template.ValidateScript = t.ValidateScript;

			// Web service calls are converted one by one; headers and parameters become
			// ListItemValue arrays only when present locally.
			if (t.WebServiceCalls != null)
			{
				List<BELRELIO.PowerForms.Lib.WSData.WebServiceCall> calls = new List<BELRELIO.PowerForms.Lib.WSData.WebServiceCall>();
				foreach (PowerForms.Core.WebServiceCall ws in t.WebServiceCalls)
				{
					BELRELIO.PowerForms.Lib.WSData.WebServiceCall call = new BELRELIO.PowerForms.Lib.WSData.WebServiceCall();
					call.Attributes = ws.Attributes.ToArray();
					call.AttributeHeaders = ws.AttributeHeaders.ToArray();
					call.StoredCredentials = ws.StoredCredentials;
					call.HandleNamespaces = ws.HandleNamespaces;
					call.MethodName = ws.MethodName;
					call.Name = ws.Name;
					if (ws.Headers != null)
					{
						List<BELRELIO.PowerForms.Lib.WSData.ListItemValue> headers = new List<BELRELIO.PowerForms.Lib.WSData.ListItemValue>();
						foreach (FieldValue lp in ws.Headers)
						{
							headers.Add(new BELRELIO.PowerForms.Lib.WSData.ListItemValue()
							{
								Name = lp.Name,
								Value = lp.Value
							});
						}
						call.Headers = headers.ToArray();
					}
					if (ws.Parameters != null)
					{
						List<BELRELIO.PowerForms.Lib.WSData.ListItemValue> parameters = new List<BELRELIO.PowerForms.Lib.WSData.ListItemValue>();
						foreach (FieldValue lp in ws.Parameters)
						{
							parameters.Add(new BELRELIO.PowerForms.Lib.WSData.ListItemValue()
							{
								Name = lp.Name,
								Value = lp.Value
							});
						}
						call.Parameters = parameters.ToArray();
					}
					call.Url = ws.Url;
					call.XML = ws.XML;
					call.XmlNs = ws.XmlNs;
					call.XPathQuery = ws.XPathQuery;
					calls.Add(call);
				}
				template.WebServiceCalls = calls.ToArray();
			}

			template.Width = t.Width;
			return template;
		}

		/// <summary>
		/// Sends raw template XML to the service for parsing. The reply goes through the same error
		/// checks and conversion as GetFormTemplate and is reported on CustomizationLoaded.
		/// </summary>
		public void ParseTemplateXML(string xml)
		{
			string wsURL = LibrarySettings.WebServicesUrl + "/PWFDataServices.asmx";
			DataServicesSoapClient s = new DataServicesSoapClient();
			s.Endpoint.Address = new EndpointAddress(wsURL);
			Utils.FixServiceProtocol(s.Endpoint.Binding, wsURL);

			s.ParseFormTemplateCompleted += (s3, e3) =>
				{
					if (e3.Error != null)
					{
						if (CustomizationLoaded != null)
						{
							CustomizationLoaded(this, new CustomizationLoadedEventArgs() { Error = e3.Error });
						}
						return;
					}
					if (!string.IsNullOrEmpty(e3.Result.ErrorMessage))
					{
						if (CustomizationLoaded != null)
						{
							CustomizationLoaded(this, new CustomizationLoadedEventArgs() { Error = new Exception(e3.Result.ErrorMessage) });
						}
						return;
					}
					// Here the conversion sits inside the args initializer, so it runs only when
					// there are subscribers.
					if (CustomizationLoaded != null)
					{
						CustomizationLoaded(this, new CustomizationLoadedEventArgs()
						{
							Template = GetLocalTemplateFromServerTemplate(e3.Result.Template)
						});
					}
				};
			s.ParseFormTemplateAsync(xml);
		}
		/// <summary>
		/// Asks the service for every customization stored for the given list and content type; the
		/// result is reported on AllCustomizationsLoaded.
		/// </summary>
		public void LoadMulti(string url, string listName, string contentTypeIdOrName)
		{
			string wsURL = LibrarySettings.WebServicesUrl + "/PWFDataServices.asmx";
			DataServicesSoapClient s = new DataServicesSoapClient();
			s.Endpoint.Address = new EndpointAddress(wsURL);
			Utils.FixServiceProtocol(s.Endpoint.Binding, wsURL);

			s.GetAllCustomizationsCompleted += (s3, e3) =>
				{
					// The || short-circuits, so e3.Result is read only when there is no transport
					// error. Inside the block the transport error takes precedence and the service
					// message is wrapped only when Error is null.
					if (e3.Error != null || !string.IsNullOrEmpty(e3.Result.ErrorMessage))
					{
						Exception ex = e3.Error;
						if (e3.Error == null && !string.IsNullOrEmpty(e3.Result.ErrorMessage))
						{
							ex = new Exception(e3.Result.ErrorMessage);
						}
						if (AllCustomizationsLoaded != null)
						{
							AllCustomizationsLoaded(this, new AllCustomizationsLoadedEventArgs() { Error = ex });
						}
						return;
					}
					if (AllCustomizationsLoaded != null)
					{
						AllCustomizationsLoaded(this, new AllCustomizationsLoadedEventArgs()
						{
							Customizations = e3.Result.Customizations
						});
					}
				};
			s.GetAllCustomizationsAsync(App.ConfigurationListUrl, App.ConfigurationListName, url, listName, contentTypeIdOrName);
		}

		/// <summary>
		/// Saves a whole template through the service. On success the Id reported is the
		/// CustomizationId of the template returned by the service, not of the local one passed in.
		/// </summary>
		public void Save(FormTemplate template)
		{
			string wsURL = LibrarySettings.WebServicesUrl + "/PWFDataServices.asmx";
			DataServicesSoapClient s = new DataServicesSoapClient();
			s.Endpoint.Address = new EndpointAddress(wsURL);
			Utils.FixServiceProtocol(s.Endpoint.Binding, wsURL);

			s.SaveFormDesignCompleted += (s3, e3) =>
				{
					if (e3.Error != null || !string.IsNullOrEmpty(e3.Result.ErrorMessage))
					{
						Exception ex = e3.Error;
						if (e3.Error == null && !string.IsNullOrEmpty(e3.Result.ErrorMessage))
						{
							ex = new Exception(e3.Result.ErrorMessage);
						}
						if (CustomizationsSaved != null)
						{
							CustomizationsSaved(this, new CustomizationSavedEventArgs() { Error = ex });
						}
						return;
					}
					if (CustomizationsSaved != null)
					{
						CustomizationsSaved(this, new CustomizationSavedEventArgs()
						{
							Id = e3.Result.Template.CustomizationId
						});
					}
				};
			// The conversion is evaluated when Save is called, so changes made to the local
			// template after this point do not affect the request; controls flagged NotSaved are
			// not sent.
			s.SaveFormDesignAsync(App.ConfigurationListUrl, App.ConfigurationListName, GetServerTemplateFromLocalTemplate(template));
		}

		/// <summary>
		/// Writes a customization record straight into the configuration list through DataLoader
		/// instead of the web service. An empty or null customizationId creates a new item; any
		/// other value updates the item with that ID.
		/// </summary>
		public void Save(string url, string listName, string customizationId, string metadata, string condition, string contentTypeName)
		{
			DataLoader loader = new DataLoader(App.ConfigurationListUrl, App.ConfigurationListName);
			GenericListItem item = new GenericListItem();
			// ID is set only for an update, so an insert carries no ID and the new one comes back
			// in the insert result.
			if (!string.IsNullOrEmpty(customizationId))
			{
				item.SetValue("ID", customizationId);
			}
			item.SetValue("Metadata", metadata);
			item.SetValue("ListUrl", url);
			item.SetValue("ListName", listName);
			
			// Builds the title as listName.contentTypeName, adding the condition when present and
			// cutting it to 20 characters followed by "..." when it is longer. For example,
			// "Orders", "Item" and a 25-character condition give "Orders.Item." plus the first 20
			// characters and "...", while a condition of exactly 20 characters is added whole with
			// no ellipsis.
			string title = string.Format("{0}.{1}", listName, contentTypeName);
			if (!string.IsNullOrEmpty(condition))
			{
				if (condition.Length > 20)
				{
					title = title + "." + condition.Substring(0, 20) + "...";
				}
				else
				{
					title = title + "." + condition;
				}
			}
			item.SetValue("Title", title);
			item.SetValue("Condition", condition);
			item.SetValue("ContentTypeName", contentTypeName);

			// The same emptiness test as above picks update or insert, so the ID field and the
			// chosen operation always agree.
			if (!string.IsNullOrEmpty(customizationId))
			{
				loader.UpdateCompleted += (s, e) =>
					{
						// A failure is shown in a dialog, and CustomizationsSaved is raised
						// afterwards either way, with the original customizationId and no Error
						// set on the args.
						if (e.Error != null)
						{
							DialogWindow.ShowErrorMessageBox("Saving customizations failed.\n\n" + e.Error.Message, "", Localizer.Instance.GetTranslation("Generic_Error"), false);
						}
						if (CustomizationsSaved != null)
						{
							CustomizationsSaved(this, new CustomizationSavedEventArgs()
							{
								Id = customizationId
							});
						}
					};
				loader.Update(item);
			}
			else
			{
				// The insert path reports e.NewId from the DataLoader result; as on the update
				// path, a failure is shown in a dialog and the event still fires without an Error.
				loader.InsertCompleted += (s, e) =>
				{
					if (e.Error != null)
					{
						DialogWindow.ShowErrorMessageBox("Saving customizations failed.\n\n" + e.Error.Message, "", Localizer.Instance.GetTranslation("Generic_Error"), false);
					}
					if (CustomizationsSaved != null)
					{
						CustomizationsSaved(this, new CustomizationSavedEventArgs()
						{
							Id = e.NewId
						});
					}
				};
				loader.Insert(item);
			}
		}

		/// <summary>
		/// Sends the local template, converted with GetServerTemplateFromLocalTemplate, to the
		/// service and reports the returned XML text on GetFormDesignXMLCompleted.
		/// </summary>
		public void GetFormDesignXML(FormTemplate template)
		{
			string wsURL = LibrarySettings.WebServicesUrl + "/PWFDataServices.asmx";
			DataServicesSoapClient s = new DataServicesSoapClient();
			s.Endpoint.Address = new EndpointAddress(wsURL);
			Utils.FixServiceProtocol(s.Endpoint.Binding, wsURL);

			s.GetFormDesignXMLCompleted += (s3, e3) =>
				{
					if (e3.Error != null || !string.IsNullOrEmpty(e3.Result.ErrorMessage))
					{
						Exception ex = e3.Error;
						if (e3.Error == null && !string.IsNullOrEmpty(e3.Result.ErrorMessage))
						{
							ex = new Exception(e3.Result.ErrorMessage);
						}
						if (GetFormDesignXMLCompleted != null)
						{
							// On failure Result is set to an empty string rather than null, so
							// subscribers can read it without a null check.
							GetFormDesignXMLCompleted(this, new StringResultEventArgs() { Error = ex, Result = "" });
						}
						return;
					}
					if (GetFormDesignXMLCompleted != null)
					{
						GetFormDesignXMLCompleted(this, new StringResultEventArgs()
						{
							Error = null,
							Result = e3.Result.Result
						});
					}
				};
			s.GetFormDesignXMLAsync(GetServerTemplateFromLocalTemplate(template));
		}
	}
}
