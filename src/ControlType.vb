''' <summary>
''' Lists the kinds of control a field can be shown as.
''' </summary>
Public Enum ControlType
    Ignore
    TextBox
    ComboBox
    MultiLineTextBox
    Label
    [Date]
    PercentUpDown
    NumericText
End Enum
