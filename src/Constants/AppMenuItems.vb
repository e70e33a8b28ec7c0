' Holds menu names and menu item captions as string constants, including a single hyphen kept as
' the menu separator value.
Namespace Constants
    Public Class AppMenuItems
        Public Const LeftMenu As String = "LeftMenu"
        Public Const RightMenu As String = "RightMenu"
        Public Const MenuSeparator As String = "-"
        Public Const ExitMenuItem As String = "Exit Application"
        Public Const AboutMenuItem As String = "About..."
        Public Const SaveMenuItem As String = "Save"
        Public Const CancelMenuItem As String = "Cancel"
    End Class
End Namespace
