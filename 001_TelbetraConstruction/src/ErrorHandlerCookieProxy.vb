''' <summary>
''' Registers a native error-handler cookie when created and removes it when disposed, so the
''' object's lifetime bounds the registration. The constructor turns the mode into two flags, passes
''' them to AddErrorHandlerCookie and keeps the returned pointer. Dispose hands that pointer to
''' RemoveErrorHandlerCookie once. If the add call throws, the pointer stays Zero and removal is
''' skipped.
''' </summary>
Public Class ErrorHandlerCookieProxy
    Implements IDisposable

    Public Enum Mode
        Unknown
        Direct
        Collect
        Silent
    End Enum

    Sub New(mode As Mode)
        Try
            m_Mode = mode
            Dim bCollect As Boolean = False
            Dim bSilent As Boolean = False

            ' Direct and Unknown leave both flags False; only Collect sets the collect flag and
            ' only Silent sets the silent flag.
            Select Case m_Mode
                Case Mode.Collect
                    bCollect = True
                Case Mode.Silent
                    bSilent = True
            End Select

            m_NativePtr = Telbetra.Construction.Callbacks.AddErrorHandlerCookie.Invoke(bCollect, bSilent)
        Catch ex As Exception

        End Try

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GC.SuppressFinalize(Me)
        Dispose(True)
    End Sub

    Public Sub Dispose(disposing As Boolean)
        If Not (m_bIsDisposed) Then
            If (disposing) Then
                Try
                    If Not (m_NativePtr = IntPtr.Zero) Then
                        Telbetra.Construction.Callbacks.RemoveErrorHandlerCookie.Invoke(m_NativePtr)
                    End If
                Catch ex As Exception

                End Try
            End If
            ' Set even when disposing is False, so any later Dispose call does nothing.
            m_bIsDisposed = True
        End If
    End Sub

    Private m_Mode As Mode = Mode.Direct
    Private m_NativePtr As IntPtr = IntPtr.Zero
    Private m_bIsDisposed As Boolean = False
End Class
