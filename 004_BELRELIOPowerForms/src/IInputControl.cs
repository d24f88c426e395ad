/*
 * Values cross this interface as strings. GetValue and SetValue carry the stored value,
 * GetDisplayValue the text shown, and ClearValue empties it. InputControlValueChanged reports
 * changes to the value. LoadLookupData takes a field, a value, a query type and an operator. The
 * Set and GetVisible members cover the control's border, colours, font, enabled, visible and
 * read-only state.
 */
namespace BELRELIO.PowerForms
{
    using System;
    using System.Windows;
    using System.Windows.Media;

    /// <summary>
    /// A rendered control that holds a value of the form: what FormControl and FormTemplate call on
    /// it.
    /// </summary>
    public interface IInputControl
    {
        event EventHandler LookupLoaded;
        event EventHandler InputControlValueChanged;

        bool IsActionControl { get; }
        string ConstraintFieldValue { get; set; }

        string GetValue();
        void SetValue(string value);
        string GetDisplayValue();
        void ClearValue();
        void LoadLookupData(string fieldName, string fieldValue, string queryType, string queryOperator);

        void SetBorder(Brush brush);
        void SetBorderThickness(Thickness thickness);
        void SetBackground(Brush brush);
        void SetForeground(Brush brush);
        void SetFontWeight(FontWeight weight);
        void SetFontItalics(bool italics);
        void SetEnable(bool enable);
        void SetVisible(bool visible);
        bool GetVisible();
        void SetReadOnly(bool readOnly);
    }
}
