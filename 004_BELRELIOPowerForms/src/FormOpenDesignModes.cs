/*
 * Names four design-open modes valued 0 to 3; an unset field reads as Default.
 */
namespace BELRELIO.PowerForms
{
    public enum FormOpenDesignModes
    {
        Default = 0,
        NoEdit = 1,
        NoDesign = 2,
        NoEditOrDesign = 3
    }
}
