Public Class ShellApplication

    Public Shared Sub Main()
        Dim application As New ShellApplication()
        application.Run()
    End Sub

    Private Sub Run()
        Dim controller As New ApplicationController()
        Dim exitOnError As Boolean = False
        Const title As String = "Application Startup"
        'first check for existence of app data folders
        ConstructAppDataFolders()
        Try
            'create and register the field code provider
            Dim fieldCodes As New FieldCodeProvider(controller)
            ' Registered before the shell form runs, because presenters call GetFieldCodeProvider
            ' while they are being constructed.
            controller.Add(Constants.AppInfoItems.FieldCodes, fieldCodes)
        Catch ex As FieldCodeProvider.FieldCodeException
            MessageBox.Show(String.Format("{0} {1}", ex.Message, "Program cannot continue."), _
                title, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            exitOnError = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, title)
            MessageBox.Show(String.Format("{0} {1}", ex.Message, "Program cannot continue."), _
                title, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            exitOnError = True
        End Try

        'run the startup if the preceding worked
        If exitOnError = False Then
            ' The shell form runs only if the field code provider was created and registered.
            Application.Run(controller.GetShellForm())
        End If
    End Sub

    ''' <summary>
    ''' Ensures required application data folders exist.
    ''' </summary>
    ''' <remarks>
    ''' In case of first-time installers, ensures app data folders exist. If no
    ''' app data exists, creates the folder structure.
    ''' </remarks>
    Private Sub ConstructAppDataFolders()

        'App data sttored in "\My Documents\CFI Plots"
        If IO.Directory.Exists(AppInfo.DocumentFolderPath) = False Then
            'construct the folders
            IO.Directory.CreateDirectory(AppInfo.DocumentFolderPath)
            ' CreateDirectory does nothing if the folder already exists.
            IO.Directory.CreateDirectory(AppInfo.InWorkFolderPath)
            IO.Directory.CreateDirectory(AppInfo.FinishedFolderPath)
        Else
            ' An existing parent may lack either subfolder, so each one is checked on its own.
            If IO.Directory.Exists(AppInfo.InWorkFolderPath) = False Then
                IO.Directory.CreateDirectory(AppInfo.InWorkFolderPath)
            End If
            If IO.Directory.Exists(AppInfo.FinishedFolderPath) = False Then
                IO.Directory.CreateDirectory(AppInfo.FinishedFolderPath)
            End If
        End If

    End Sub

End Class
