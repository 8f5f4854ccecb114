' Passes Btrieve-style record calls to the shared NativeInterface singleton and routes every call
' through one module-level lock. The Integer overload of BTRCALL narrows its arguments and
' forwards them to the Short/Byte overload. BtrCreate and BtrOpen turn a file name into a
' zero-terminated byte key and send it with key number 0. When gtSchalter.bLoggen is set, each
' native call is bracketed by start and end entries written through
' clsSVCFunc.SchreibeAufTaskList. Otherwise the same call runs without those entries.
Imports prm_kfg
Imports glob_kfg
Imports System.Reflection
Imports System.Text
Imports Telbetra.Framework
Imports Telbetra.Framework.Interop.Btrieve
Imports StringTools = Telbetra.Construction.Text.StringTools

Public Module Dec60g

    ''' <summary>
    ''' Shared by every call path in this module, so only one thread at a time is inside SqlBtrCall.
    ''' The task-list logging runs outside the lock.
    ''' </summary>
    Private m_Lock As New Object

    Public Function BTRCALL(ByVal operationCode As Integer, ByVal positionBlock As Byte(),
                             ByVal dataBuffer As Byte(),
                             ByRef dataLength As Integer,
                             ByVal keyBuffer As Byte(),
                             ByVal keyLength As Integer,
                             ByVal keyNumber As Integer) As Short

        ' CShort and CByte raise an OverflowException before any native call when a value is out
        ' of range. For example, a keyLength of 300 or a keyNumber of -1 fails here.
        Return BTRCALL(CShort(operationCode), positionBlock, dataBuffer, dataLength, keyBuffer, CByte(keyLength), CByte(keyNumber))

    End Function

    Public Function BTRCALL(ByVal operationCode As Short, ByVal positionBlock As Byte(), ByVal dataBuffer As Byte(), ByRef dataLength As Integer, ByVal keyBuffer As Byte(), ByVal keyLength As Byte, ByVal keyNumber As Byte) As Short
        Dim objCaller As Object = Nothing

        ' Both branches make the identical native call and differ only in the surrounding log
        ' entries. A change to the call must therefore be made in both branches.
        If gtSchalter.bLoggen = True Then
            clsSVCFunc.SchreibeAufTaskList(TXT_TASK_START_STANDARD, "btr: OpCode (" & operationCode.ToString & ")...", objCaller)

            SyncLock m_Lock
                BTRCALL = SingletonBase(Of NativeInterface, Lazy(Of NativeInterface)).Instance.SqlBtrCall(
                    operationCode,
                    positionBlock,
                    dataBuffer,
                    dataLength,
                    keyBuffer,
                    keyLength,
                    keyNumber)
            End SyncLock

            clsSVCFunc.SchreibeAufTaskList(TXT_TASK_ENDE_STANDARD, "btr: OpCode (" & operationCode.ToString & ") Done.", objCaller)
        Else
            SyncLock m_Lock
                BTRCALL = SingletonBase(Of NativeInterface, Lazy(Of NativeInterface)).Instance.SqlBtrCall(
                    operationCode,
                    positionBlock,
                    dataBuffer,
                    dataLength,
                    keyBuffer,
                    keyLength,
                    keyNumber)
            End SyncLock
        End If

    End Function

#Region "BtrCreate"
    Public Function BtrCreate(ByVal positionBlock As Byte(), ByVal dataBuffer As Byte(), ByRef dataLength As Integer, ByVal fileName As String) As Short
        ' The appended Chr(0) terminates the name for the native side. KLen counts every byte that
        ' GetBytes returns, terminator included, so a name whose bytes exceed 255 makes CByte
        ' overflow.
        Dim FileNamePfad As Byte() = StringTools.GetBytes(fileName & Chr(0))
        Dim KLen As Byte = CByte(FileNamePfad.Length)
        Dim objCaller As Object = Nothing

        If gtSchalter.bLoggen = True Then
            clsSVCFunc.SchreibeAufTaskList(TXT_TASK_START_STANDARD, "btr: Create (" & fileName & ")...", objCaller)

            SyncLock m_Lock
                ' The caller's data buffer and length go through unchanged; only the key buffer
                ' carries the file name.
                BtrCreate = SingletonBase(Of NativeInterface, Lazy(Of NativeInterface)).Instance.SqlBtrCall(BTR_CREATE, positionBlock, dataBuffer, dataLength, FileNamePfad, KLen, CByte(0))
            End SyncLock

            clsSVCFunc.SchreibeAufTaskList(TXT_TASK_ENDE_STANDARD, "btr: Create (" & fileName & ") Done.", objCaller)
        Else
            SyncLock m_Lock
                BtrCreate = SingletonBase(Of NativeInterface, Lazy(Of NativeInterface)).Instance.SqlBtrCall(BTR_CREATE, positionBlock, dataBuffer, dataLength, FileNamePfad, KLen, CByte(0))
            End SyncLock
        End If

    End Function
#End Region

#Region "BtrOpen"
    Public Function BtrOpen(ByVal positionBlock() As Byte, ByVal fileName As String) As Short
        Dim FileNamePfad As Byte() = StringTools.GetBytes(fileName & Chr(0))
        Dim KLen As Byte = CType(FileNamePfad.Length, Byte)
        Dim objCaller As Object = Nothing

        If gtSchalter.bLoggen = True Then
            clsSVCFunc.SchreibeAufTaskList(TXT_TASK_START_STANDARD, "btr: Open (" & fileName & ")...", objCaller)

            SyncLock m_Lock
                ' Open sends no data buffer. Nothing passed to the ByRef Integer length becomes 0
                ' in a temporary, so any length written back by the native call is discarded.
                BtrOpen = SingletonBase(Of NativeInterface, Lazy(Of NativeInterface)).Instance.SqlBtrCall(BTR_OPEN, positionBlock, Nothing, Nothing, FileNamePfad, KLen, CType(0, Byte))
            End SyncLock

            clsSVCFunc.SchreibeAufTaskList(TXT_TASK_ENDE_STANDARD, "btr: Open (" & fileName & ") Done.", objCaller)
        Else
            SyncLock m_Lock
                BtrOpen = SingletonBase(Of NativeInterface, Lazy(Of NativeInterface)).Instance.SqlBtrCall(BTR_OPEN, positionBlock, Nothing, Nothing, FileNamePfad, KLen, CType(0, Byte))
            End SyncLock
        End If

    End Function
#End Region
End Module
