using System.Windows.Controls;

namespace BELRELIO.PowerForms
{
    /// <summary>
    /// An entry of the DesignMenu; the menu reacts to the mouse going down on it.
    /// </summary>
    public class MenuItem : ContentControl
    {
    }
}
