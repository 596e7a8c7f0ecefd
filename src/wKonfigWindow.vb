Imports System.Windows.Forms

Public Class wKonfigWindow

    Private Sub wKonfigWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Konfiguration" & Kopfzeile
        ' Offered are the installs that SearchEdgecam finds; it shows its own message when there is none.
        Dim search As New AddIn
        search.SearchEdgecam()
        For Each app As AddIn.app_map In search.ApplicationMap
            If app.version <> "" Then cbVersion.Items.Add(app.version)
        Next
        ' Exactly the texts that SaveAsSat's Select Case expects.
        cbFormat.Items.AddRange(New String() {"ACIS (*.sat)", "Step (*.stp)", "Parasolid (*.X_T)", "SpaceClaim (*.scdoc)"})
        cbVersion.SelectedItem = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Spaceclaim", "lastECVersion", Nothing)
        cbFormat.SelectedItem = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Spaceclaim", "CadLinkFormat", Nothing)
    End Sub

    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click

        ' A list left with no choice keeps the value stored before.
        If cbVersion.SelectedItem IsNot Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Spaceclaim", "lastECVersion", cbVersion.SelectedItem)
        End If
        If cbFormat.SelectedItem IsNot Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Spaceclaim", "CadLinkFormat", cbFormat.SelectedItem)
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub bCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
