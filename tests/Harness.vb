''' <summary>
''' Starts the program once per test process, as ShellApplication.Run does, and drives it as a
''' user would: plot files written by the tests, chosen in the plot list, message boxes answered.
''' </summary>
Public Module Harness

    Public Const PlotFolder As String = "\My Documents\CFI Plots"
    Public Const FieldCodesPath As String = "\Program Files\CFIFielder\FieldCodes.txt"
    Public Const Header As String = "0,{H},12,6/15/2010,1,North slope,1.0"
    Public Const PlotLine As String = "1,{P},35,180,2,"

    Private _Controller As ApplicationController

    ''' <summary>The shared controller; the first call puts FieldCodes.txt in place and shows the shell.</summary>
    Public ReadOnly Property Controller() As ApplicationController
        Get
            If _Controller Is Nothing Then
                InstallFieldCodes()
                For Each folder In {"In Work", "Finished"}
                    Directory.CreateDirectory(PlotFolder & "\" & folder)
                Next
                _Controller = New ApplicationController()
                _Controller.Add("FieldCodes", New FieldCodeProvider(_Controller))
                _Controller.GetShellForm().Show()
                Application.DoEvents()
            End If
            Return _Controller
        End Get
    End Property

    Public Sub InstallFieldCodes()
        Directory.CreateDirectory(Path.GetDirectoryName(FieldCodesPath.Replace("\", "/")))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FieldCodes.txt"), FieldCodesPath, True)
    End Sub

    ''' <summary>A controller whose field codes are the given lines, laid out as FieldCodes.txt is.</summary>
    Public Function ControllerWithCodes(ByVal ParamArray lines() As String) As ApplicationController
        File.WriteAllLines(FieldCodesPath, lines)
        Try
            Dim c As New ApplicationController()
            c.Add("FieldCodes", New FieldCodeProvider(c))
            Return c
        Finally
            InstallFieldCodes()
        End Try
    End Function

    ''' <summary>One line of FieldCodes.txt in its fixed columns.</summary>
    Public Function CodeLine(ByVal type As Integer, ByVal number As Integer, ByVal name As String, Optional ByVal code As String = "") As String
        Return type.ToString & Space(5) & number.ToString.PadLeft(4) & code.PadRight(6) & Space(2) & code.PadRight(33) & name.PadRight(10) & "   1   0"
    End Function

    ''' <summary>Writes a plot file and drops any working or finished copy left from an earlier test.</summary>
    Public Function WritePlot(ByVal name As String, ByVal ParamArray lines() As String) As String
        Controller.ToString()
        File.Delete(WorkCopy(name))
        File.Delete(PlotFolder & "\Finished\" & name & ".out")
        File.WriteAllLines(PlotFolder & "\" & name & ".cfi", lines)
        Return PlotFolder & "\" & name & ".cfi"
    End Function

    Public Function WorkCopy(ByVal name As String) As String
        Return PlotFolder & "\In Work\" & name & ".nwk"
    End Function

    Public ReadOnly Property Shell() As MainAppForm
        Get
            Return Controller.GetShellForm()
        End Get
    End Property

    Public ReadOnly Property PlotList() As DocumentList
        Get
            Return CType(Controller.GetWorkpanelByName("PlotListPanel"), PlotListPanel)._DocumentList
        End Get
    End Property

    Public ReadOnly Property MainPanel() As PlotMainPanel
        Get
            Return CType(Controller.GetWorkpanelByName("PlotMainPanel"), PlotMainPanel)
        End Get
    End Property

    Public ReadOnly Property StatusText() As String
        Get
            Return Shell.MainStatusBar.Text
        End Get
    End Property

    ''' <summary>Chooses the file in the plot list with Enter, as a user does, the list having just got the focus.</summary>
    Public Sub ChoosePlot(ByVal name As String)
        Raise(PlotList, "OnGotFocus", EventArgs.Empty)
        PlotList.SelectedItem = name & ".cfi"
        Raise(PlotList, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>Raises a control's event through its protected On method, as the user's input does.</summary>
    Public Sub Raise(ByVal ctrl As Control, ByVal method As String, ByVal e As EventArgs)
        ctrl.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctrl, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>Writes and opens a plot, which must open without a message, returning its main panel.</summary>
    Public Function OpenPlot(ByVal name As String, ByVal ParamArray lines() As String) As PlotMainPanel
        WritePlot(name, lines)
        Assert.Empty(Answering("OK", Sub() ChoosePlot(name)))
        Return MainPanel
    End Function

    ''' <summary>Closes the open plot, if any, without saving, so the next test starts at the plot list.</summary>
    Public Sub CloseAnyPlot()
        If Controller.Workpanels.ContainsKey("PlotMainPanel") Then MainPanel.ClosePanel()
        Application.DoEvents()
    End Sub

    ''' <summary>Finds a menu item by its text in the left (File) or right menu.</summary>
    Public Function MenuItem(ByVal text As String) As MenuItem
        For Each m As MenuItem In {Shell.LeftMenuItem, Shell.RightMenuItem}
            For Each item As MenuItem In m.MenuItems
                If item.Text = text Then Return item
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks a menu item, which a user can do only while it is enabled.</summary>
    Public Sub Click(ByVal text As String)
        Assert.True(MenuItem(text).Enabled, text & " is disabled")
        MenuItem(text).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Chooses the list entry as a user does, by activating it.</summary>
    Public Sub Activate(ByVal list As ListView, ByVal index As Integer)
        list.SelectedIndices.Clear()
        list.Items(index).Selected = True
        Raise(list, "OnItemActivate", EventArgs.Empty)
    End Sub

    Public Function FindControl(ByVal parent As Control, ByVal name As String) As Control
        Return parent.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Runs the action and answers each message box it opens with the named button; returns the
    ''' boxes' captions and texts as "caption: text".
    ''' </summary>
    Public Function Answering(ByVal button As String, ByVal action As Action) As List(Of String)
        Dim seen As New List(Of String)
        WhileOpen(action, Function(f)
                              Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                              Dim b = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = button)
                              If text Is Nothing OrElse b Is Nothing Then Return False
                              seen.Add(f.Text & ": " & CStr(text.GetValue(f)))
                              b.PerformClick()
                              Return True
                          End Function)
        Return seen
    End Function

    ''' <summary>Runs the action, handing each modal form it opens to the handler until the handler takes one.</summary>
    Public Sub WhileOpen(ByVal action As Action, ByVal handler As Func(Of Form, Boolean))
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                           If f.Modal AndAlso handler(f) Then Exit Sub
                                       Next
                                   End Sub
            timer.Start()
            action()
            Application.DoEvents()
        End Using
    End Sub

End Module
