// Namespaces that only using directives name: PWFLicensing (CustomizationOverride.cs, Group.cs,
// List.cs, ListCustomization.cs, ListItem.cs, ListItemValue.cs, ListView.cs, PeopleOrGroup.cs),
// Services (EvalHelper.cs, Field.cs) and Licencing (Utilities.asmx.cs). No type of them is used.
namespace BELRELIO.PowerWebForms.PWFLicensing
{
}

namespace BELRELIO.PowerWebForms.Services
{
}

namespace BELRELIO.PowerWebForms.Licencing
{
}
