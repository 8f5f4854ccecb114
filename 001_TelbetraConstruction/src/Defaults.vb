' Holds the shared text encoding (UTF-16 Unicode) used, for example, by ByteBuffer's log writer.
Imports System.Text

Public NotInheritable Class Defaults
    Public Shared ReadOnly Encoding As System.Text.Encoding = System.Text.Encoding.Unicode

    Private Sub New()
        MyBase.New()
    End Sub
End Class
