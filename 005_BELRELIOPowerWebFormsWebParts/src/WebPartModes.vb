''' <summary>
''' Overrides the form options of the designer (FormOpenDesignModes in the designer): the name is
''' passed to the form as _pf_OpenDesignMode.
''' </summary>
Public Enum OpenDesignModes
    [Default] = 0
    NoEdit = 1
    NoDesign = 2
    NoEditOrDesign = 3
End Enum

''' <summary>
''' Whether the form opens in an IFrame (Yes), inline from HTMLTemplateNoFrame.html (No), or as the
''' browser's capabilities decide (Auto).
''' </summary>
Public Enum IFrameModes
    Yes
    No
    Auto
End Enum
