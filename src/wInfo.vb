' Shows an information dialog whose caption is "Info" plus the shared Kopfzeile text, and fills
' its two rich text boxes with fixed German text on load.
Imports System.Windows.Forms

Public Class wInfo

    Private Sub wInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Info" & Kopfzeile
        rtBox1.Text = "Mit diesem Tool stellen wir unseren Kunden ein Tool zur Verfügung," & vbCrLf & _
                      "mit dem auf einfache Art und Weise SpaceClaim Modelle nach" & vbCrLf & _
                      "Edgecam übergeben werden können." & vbCrLf & vbCrLf & _
                      "LORNELOR GmbH& Co.KG" & vbCrLf & _
                      "Musterstr. 1" & vbCrLf & _
                      "12345 Musterstadt" & vbCrLf & _
                      "www.lornelor.example"

        rtBox2.Text = "Ein spezieller Dank geht an unsere Edgecam Kollegen in Holland," & vbCrLf & _
                      "die Firma Jaldeto." & vbCrLf & _
                      "M. Muster - Jaldeto Industriële Automatisering Holland."

    End Sub

    Private Sub bOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOK.Click

        ' Setting DialogResult before closing lets a caller using ShowDialog receive OK instead of
        ' Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
