/*
 * Defines four border kinds: Independent, Top, Body and Bottom.
 */
namespace BELRELIO.PowerForms.Controls
{
    public enum BorderType
    {
        Independent,
        Top,
        Body,
        Bottom
    }
}
