''' <summary>
''' Shows a pick list of census codes for MSA/MDs, states or counties. The kind comes from the
''' shared classCensusData.locType, and the list is narrowed by the State and MSA properties, which
''' must be set before Load runs. Load fills lstLocation and selects the first entry. An empty list
''' or any exception sets Abort. Select, or a double-click on an item, closes with OK, and Cancel
''' closes with Cancel.
''' </summary>
Public Class frmProbLocation

    Inherits System.Windows.Forms.Form

    Private _state As String
    Private _msa As String

    Private census As New classCensusData

    Public Property MSA() As String
        Get
            Return Me._msa
        End Get
        Set(ByVal Value As String)
            Me._msa = Value
            ' Any casing of "NA" is stored as "00000", which Load treats as no MSA filter.
            If Me._msa.ToUpper = "NA" Then Me._msa = "00000"
        End Set
    End Property

    Public Property State() As String
        Get
            Return Me._state
        End Get
        Set(ByVal Value As String)
            Me._state = Value
            ' Any casing of "NA" is stored as "00", which the MSA and county lists treat as no state
            ' filter.
            If Me._state.ToUpper = "NA" Then Me._state = "00"
        End Set
    End Property

    Private Sub frmProbLocation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim locList As New List(Of String)

        Try
            Select Case classCensusData.locType

                Case classCensusData.locationType.MSA
                    Me.Text = "MSA/MD Code Choice List"
                    ' If State was never set, .Length throws here, and the Catch turns that into
                    ' Abort. An empty State or "00" lists every MSA.
                    If Me.State.Length > 0 And Me.State <> "00" Then
                        lblSelectedLoc.Text = "MSA/MDs in State '" & Me.State & "'"
                        locList = census.GetMSAByState(Me.State)
                    Else
                        lblSelectedLoc.Text = "All MSA/MDs"
                        locList = census.GetAllMSAs
                    End If

                Case classCensusData.locationType.State
                    Me.Text = "State Code Choice List"
                    If Me.MSA.Length > 0 And Me.MSA <> "00000" Then
                        lblSelectedLoc.Text = "States in MSA/MD '" & Me.MSA & "'"
                        locList = census.GetStateByMSA(Me.MSA)
                    Else
                        lblSelectedLoc.Text = "All States"
                        locList = census.GetAllStates
                    End If

                Case classCensusData.locationType.County
                    If Me.State.Length > 0 And Me.State <> "00" Then
                        lblSelectedLoc.Text = "Counties in State '" & Me.State & "'"
                    ElseIf (Me.State.Length = 0 Or Me.State = "00") And Me.MSA <> "" And Me.MSA <> "00000" Then
                        lblSelectedLoc.Text = "Counties in MSA/MD '" & Me.MSA & "'"
                    Else
                        lblSelectedLoc.Text = "All States"
                    End If
                    Me.Text = "County Code Choice List"
                    ' For example, State "06" with MSA "12345" asks for counties in both. If that
                    ' pair yields nothing, it falls back to every county in state "06" and resets
                    ' the label to match.
                    If Me.State.Length > 0 And Me.State <> "00" And Me.MSA.Length > 0 And Me.MSA <> "00000" Then
                        lblSelectedLoc.Text &= " and MSA/MD '" & Me.MSA & "'"
                        locList = census.GetCountiesByStateMSA(Me.State, Me.MSA)
                        If locList.Count = 0 Then
                            lblSelectedLoc.Text = "Counties in State '" & Me.State & "'"
                            locList = census.GetCountiesByState(Me.State)
                        End If
                    ElseIf (Me.State.Length = 0 Or Me.State = "00") And Me.MSA.Length > 0 And Me.MSA <> "00000" Then
                        locList = census.GetCountiesByMSA(Me.MSA)
                    Else
                        ' This branch is reached when only State is a real code, or when neither
                        ' filter applies. In both cases State is passed to GetCountiesByState
                        ' exactly as stored.
                        locList = census.GetCountiesByState(Me.State)
                    End If

            End Select

            ' An empty result gives Abort, so the caller never receives an empty choice list.
            If locList.Count > 0 Then
                For i As Integer = 0 To locList.Count - 1
                    lstLocation.Items.Add(locList(i))
                Next
                lstLocation.SelectedIndex = 0
            Else
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If

        Catch ex As Exception
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End Try
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lstLocation_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstLocation.DoubleClick
        ' A double-click that lands on no item does nothing, so OK always comes with a selection.
        If Me.lstLocation.SelectedItem Is Nothing Then
            'do nothing
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
