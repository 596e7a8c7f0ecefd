' Stand-in for the CAD program's API (SpaceClaim.Api.V4): a window on a document that is saved and exported as a text
' file naming what it holds, in place of real geometry.
Imports System.IO

Namespace SpaceClaim.Api.V4

    Public Enum DocumentExportFormat
        SAT
        [STEP]
        Parasolid
    End Enum

    Public Enum AcisVersion
        Version_17_0
    End Enum

    Public Class Window
        Public Shared Property ActiveWindow As Window

        Public ReadOnly Property Document As Document

        Public Sub New(document As Document)
            Me.Document = document
        End Sub
    End Class

    Public Class Document
        ''' <summary>The document file; empty while the document has never been saved.</summary>
        Public Property Path As String

        Public Sub New(path As String)
            Me.Path = path
        End Sub

        ''' <summary>Writes the document at its Path; a new document becomes Document1.scdoc in the working folder.</summary>
        Public Sub Save()
            If Path = "" Then Path = IO.Path.GetFullPath("Document1.scdoc")
            File.WriteAllText(Path, "SpaceClaim document " & IO.Path.GetFileName(Path) & Environment.NewLine)
        End Sub

        ''' <summary>Writes the export at path.</summary>
        Public Sub Export(format As DocumentExportFormat, path As String, version As AcisVersion?)
            Dim line As String = format.ToString() & " export of " & IO.Path.GetFileName(Me.Path)
            If version.HasValue Then line &= ", ACIS " & version.Value.ToString()
            File.WriteAllText(path, line & Environment.NewLine)
        End Sub
    End Class

End Namespace
