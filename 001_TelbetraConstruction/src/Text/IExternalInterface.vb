' Exposes a form to COM callers, which can close it through closeMe; the shutdown argument is not
' used.
Imports System.Runtime.InteropServices
Imports System
Imports System.Windows.Forms
Imports System.Security.Permissions

Namespace Text
  <ComVisible(True)> Public Class IExternalInterface
    Private w As Form
    Public Sub New(w As Form)
      Me.w = w
    End Sub
    Public Sub closeMe(shutdown As Integer)
      w.Close()
    End Sub
  End Class
End Namespace
