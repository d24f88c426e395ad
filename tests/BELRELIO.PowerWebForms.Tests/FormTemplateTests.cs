/*
 * Round-trip tests: a FormTemplate or Dashboard is filled in code, written with Serialize and read
 * into a new instance with Deserialize. The copy's settings, tab and section hierarchy, controls
 * and collections are then compared with what was set.
 */
using System.Linq;
using BELRELIO.PowerWebForms;
using Xunit;

namespace BELRELIO.PowerWebForms.Tests
{
    public class FormTemplateTests
    {
        [Fact]
        public void SerializeThenDeserializeKeepsTheDesign()
        {
            var template = new FormTemplate() { HAlign = "Left", RTL = true, ShowToolbar = false, FontSize = 10.5, LoadCompletedScript = "a < b && c" };
            var tab = new FormTab() { Header = "General" };
            tab.TabSections.Add(new TabSection() { GridRow = 1 });
            var first = new FormSection() { Header = "Customer" };
            var second = new FormSection() { Header = "Address" };
            // ChangeParent attaches the sections to the tab in call order, and the copy is
            // expected to keep that order, Customer before Address.
            first.ChangeParent(tab);
            second.ChangeParent(tab);
            template.Tabs.Add(tab);
            // The control refers to its section only by the section's ID; after loading,
            // ParentSection, ParentTab and ParentTemplate are expected to be rebuilt from that ID.
            var name = new FormControl(template.Controls) { TargetFieldName = "Title", Section = second.ID, GridRow = 2 };
            template.Controls.Add(name);
            template.Controls.Add(new FormControl(template.Controls) { TargetFieldName = "Secret", IsHidden = true });
            template.ListQueries.Add(new ListQuery() { Name = "Orders", Url = "http://127.0.0.1:8080" });
            template.SQLQueries.Add(new SQLQuery() { Name = "Totals" });
            template.WebServiceCalls.Add(new WebServiceCall() { Name = "Weather" });
            template.Translations.Add(new ListItemValue("Form_SaveRecord", "Speichern \"jetzt\""));

            var loaded = new FormTemplate();
            loaded.Deserialize(template.Serialize());

            Assert.Equal("Left", loaded.HAlign);
            Assert.True(loaded.RTL);
            Assert.False(loaded.ShowToolbar);
            Assert.Equal(10.5, loaded.FontSize);
            // The script holds < and &&, which must be escaped in XML, and it has to come back
            // exactly as written.
            Assert.Equal("a < b && c", loaded.LoadCompletedScript);
            var loadedTab = Assert.Single(loaded.Tabs);
            Assert.Equal(tab.ID, loadedTab.ID);
            Assert.Equal("General", loadedTab.Header);
            Assert.Equal(1, Assert.Single(loadedTab.TabSections).GridRow);
            Assert.Equal(new[] { "Customer", "Address" }, loadedTab.Sections.Select(s => s.Header));
            Assert.Equal(2, loaded.Controls.Count);
            var loadedName = loaded.Controls.Single(c => c.TargetFieldName == "Title");
            Assert.Equal("Address", loadedName.ParentSection.Header);
            Assert.Same(loadedTab, loadedName.ParentTab);
            Assert.Same(loaded, loadedName.ParentTemplate);
            // Assert.Same and the section's Controls list check identity: the loaded control is
            // the very object the loaded section holds, not an equal copy.
            Assert.Equal(new[] { loadedName }, loadedTab.Sections[1].Controls);
            Assert.True(loaded.Controls.Single(c => c.TargetFieldName == "Secret").IsHidden);
            Assert.Equal("Orders", Assert.Single(loaded.ListQueries).Name);
            Assert.Equal("Totals", Assert.Single(loaded.SQLQueries).Name);
            Assert.Equal("Weather", Assert.Single(loaded.WebServiceCalls).Name);
            var translation = Assert.Single(loaded.Translations);
            Assert.Equal("Form_SaveRecord", translation.Name);
            Assert.Equal("Speichern \"jetzt\"", translation.Value);
        }

        [Fact]
        public void DashboardKeepsTheHtmlTemplatesOfItsTabs()
        {
            var dashboard = new Dashboard();
            // The HTML carries quotes and an entity that is already escaped once; it is expected
            // back unchanged, not unescaped.
            dashboard.Tabs.Add(new FormTab() { Header = "Overview", HTMLTemplate = "<div class=\"a\">x &amp; y</div>" });

            var loaded = new Dashboard();
            loaded.Deserialize(dashboard.Serialize());
            Assert.Equal("<div class=\"a\">x &amp; y</div>", Assert.Single(loaded.Tabs).HTMLTemplate);
        }
    }
}
