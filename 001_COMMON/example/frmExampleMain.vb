Imports System.ComponentModel
Imports System.IO

''' <summary>
''' The example's main window, an MDI parent as the data-entry program's is: its menu opens 001's forms and calls its
''' classes for the current submission. The submission manager, that program's opening screen, opens first.
''' </summary>
Public Class frmExampleMain
    Inherits Form

    ''' <summary>
    ''' Holds the first two characters of the item picked last in a State lookup. It is passed to
    ''' the location form as its State, and is "" until a state has been picked.
    ''' </summary>
    Private state As String = ""

    Public Sub New()
        Text = "Data Entry Example"
        IsMdiContainer = True
        Size = New Size(900, 650)
        MainMenuStrip = New MenuStrip()
        Controls.Add(MainMenuStrip)
        ' AddMenu pairs captions with actions by index, so both arrays must have the same length
        ' and the same order.
        AddMenu("&File", {"&Submission Manager...", "&Transmittal", "Automatic &Backup", "&Export", "&Web-Service Export...",
                          "Web-Service &Completion", "E&ncrypt File...", "&Report Viewer", "E&xit"},
                {AddressOf SubmissionManager, AddressOf Transmittal, AddressOf Backup, AddressOf Export, AddressOf WebServiceExport,
                 AddressOf WebServiceCompletion, AddressOf EncryptFile, AddressOf ReportViewer, AddressOf Close})
        AddMenu("&Tools", {"&Configuration Options...", "&Advanced Options...", "&State Location...", "&MSA/MD Location...", "C&ounty Location..."},
                {AddressOf ConfigOptions, AddressOf AdvancedOptions, Sub() Location(classCensusData.locationType.State),
                 Sub() Location(classCensusData.locationType.MSA), Sub() Location(classCensusData.locationType.County)})
    End Sub

    Private Sub AddMenu(ByVal title As String, ByVal items As String(), ByVal actions As Action())
        Dim menu As New ToolStripMenuItem(title)
        For i As Integer = 0 To items.Length - 1
            ' The action is copied into a variable declared inside the loop body, so each handler
            ' calls its own action instead of reading the loop counter after the loop has ended.
            Dim action As Action = actions(i)
            menu.DropDownItems.Add(items(i), Nothing, Sub(s, e) action())
        Next
        MainMenuStrip.Items.Add(menu)
    End Sub

    Private Sub frmExampleMain_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' The manager opens as a modal dialog once the main window is on screen, giving it an
        ' owner to centre on.
        SubmissionManager()
    End Sub

    ''' <summary>The jobs below work on the submission opened in the manager; without one they say so.</summary>
    Private Function HasSubmission() As Boolean
        ' Both a submission and a loaded transmittal are required.
        If classDESApp.submission IsNot Nothing AndAlso classDESApp.submission.Transmittal IsNot Nothing Then Return True
        MessageBox.Show("Open a submission in the Submission Manager first.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return False
    End Function

    Private Sub SubmissionManager()
        Using manager As New ExampleSubmissionManager
            manager.ShowDialog(Me)
            ' BeginInvoke queues Close on the message loop, so the main form closes only after the
            ' dialog has returned and this handler has unwound.
            If manager.ExitProgram Then BeginInvoke(New MethodInvoker(AddressOf Close))
            If manager.OpenTransmittal Then Transmittal()
        End Using
    End Sub

    Private Sub Transmittal()
        ' Only the submission is checked, not its Transmittal, so the screen also opens for a
        ' submission just started with New. Each call opens another child window.
        If classDESApp.submission Is Nothing Then Return
        Dim f As New ExampleTransmittal With {.MdiParent = Me}
        f.Show()
    End Sub

    Private Sub Backup()
        If Not HasSubmission() Then Return
        If classDESApp.strAutoBack = "NB" Then
            MessageBox.Show("Automatic backup is turned off in the configuration options.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Using f As New frmAutobackWorking
            ' The backup form gets the submission file's name without folder or extension; for
            ' data/RID-AG-YEAR.sdf that is RID-AG-YEAR.
            f.selectFile = Path.GetFileNameWithoutExtension(CStr(classDESApp.submission.Filename))
            f.ShowDialog(Me)
        End Using
    End Sub

    Private Sub Export()
        If Not HasSubmission() Then Return
        Dim file As String = CStr(classDESApp.submission.Filename)
        ' A result of 1 blocks the export and 0 goes on to mark the records. Any other result
        ' shows nothing.
        Select Case classExport.errorsExist(file, "LAR")
            Case 1
                MessageBox.Show("The submission has loan records that are not complete; it cannot be exported.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Case 0
                ' The confirmation appears only when setRecsAsEx returns Nothing; any other result
                ' shows no message.
                If classExport.setRecsAsEx(file, "LAR") Is Nothing Then
                    MessageBox.Show("The submission's loan records are marked exported.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
        End Select
    End Sub

    Private Sub WebServiceExport()
        If Not HasSubmission() Then Return
        Using dlg As New OpenFileDialog With {.Filter = "Export file (*.dat)|*.dat|All files (*.*)|*.*"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                ' Export runs on the UI thread and is given a BackgroundWorker that reports
                ' progress. Any exception it throws is shown in the error box below, and its
                ' result message is passed on to the completion form.
                Dim result = classWebServiceExport.Export(New ExampleWebServiceExport, dlg.FileName, New BackgroundWorker With {.WorkerReportsProgress = True})
                WebServiceCompletion(result.message)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "E R R O R", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub WebServiceCompletion()
        WebServiceCompletion("(no upload: the web service accepts only its maker's program)")
    End Sub

    Private Sub WebServiceCompletion(ByVal response As String)
        If Not HasSubmission() Then Return
        Using f As New frmWebServiceComplete With {.sResult = response, .DES = "HMDA"}
            f.ShowDialog(Me)
        End Using
    End Sub

    Private Sub EncryptFile()
        If Not HasSubmission() Then Return
        Using dlg As New OpenFileDialog With {.Filter = "Export file (*.dat)|*.dat|All files (*.*)|*.*"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
            Using f As New frmEncryptInProc With {.SetsFilePath = dlg.FileName, .DES = "HMDA", .SetiExType = 0}
                f.ShowDialog(Me)
            End Using
        End Using
    End Sub

    ''' <summary>Previews the online error report of the current transmittal's edits.</summary>
    Private Sub ReportViewer()
        If Not HasSubmission() Then Return
        Dim ts As classTransmittal = classDESApp.submission.Transmittal
        ' EditTS is run again so the report shows the current edits; this also resets the
        ' transmittal's status.
        classDESApp.submission.EditTS(ts)
        Dim table As New DataTable("Edits")
        table.Columns.Add("Code")
        table.Columns.Add("Description")
        For Each edit As String In ts.validityEdits.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' Each line is split at its first space, so "V120 City is required." gives Code "V120"
            ' and Description "City is required.". Only validity edits are listed here.
            table.Rows.Add(edit.Substring(0, edit.IndexOf(" ")), edit.Substring(edit.IndexOf(" ") + 1))
        Next
        Dim f As New frmReportViewer With {.MdiParent = Me, .Text = "Online Error Report"}
        f.rpt = New rptOnlineError With {.DataSource = table, .DataMember = table.TableName}
        f.Show()
    End Sub

    Private Sub ConfigOptions()
        Using f As New frmConfigOptions
            f.ShowDialog(Me)
        End Using
    End Sub

    Private Sub AdvancedOptions()
        Using f As New frmAdvancedOptions
            f.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>Picks a location from the census database; counties are those of the state picked last.</summary>
    Private Sub Location(ByVal type As classCensusData.locationType)
        If Not HasSubmission() Then Return
        ' classCensusData.locType is shared, so it is set before the dialog opens and stays set
        ' afterwards.
        classCensusData.locType = type
        Using f As New frmProbLocation With {.State = state, .MSA = ""}
            Select Case f.ShowDialog(Me)
                Case DialogResult.OK
                    ' Only a State pick updates state. MSA and County picks leave it as it was, so
                    ' counties follow the last state chosen.
                    If type = classCensusData.locationType.State Then state = CStr(f.lstLocation.SelectedItem).Substring(0, 2)
                    MessageBox.Show("Selected: " & CStr(f.lstLocation.SelectedItem), "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case DialogResult.Abort
                    ' An Abort result from the dialog stands for an empty census lookup.
                    MessageBox.Show("The census database has no such locations.", "M E S S A G E", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        End Using
    End Sub
End Class
