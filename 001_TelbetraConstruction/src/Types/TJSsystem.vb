' Holds three Short values, a String property and a two-element String array, and Clone builds a
' copy. The constructor passes sBez to Utility.Initialize so that its elements are set before use.
' Clone assigns scalars and the string directly and hands both sBez arrays to Utility.Clone.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class TJSsystem
    Implements ISimpleCloneable(Of TJSsystem)

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        ' New String array elements start as Nothing; String.Empty is passed as their value.
        Utility.Initialize(Me.sBez, String.Empty)
    End Sub

#End Region

#Region " Public Properties "

    Public Property iDefault As Short

    Public Property iDefaultAusEingabe As Short

    Public Property iDarstellung As Short

    ''' <summary>
    ''' Starts as String.Empty, and the setter throws on Nothing, so reads never return Nothing.
    ''' </summary>
    Private m_sKbez As String = String.Empty
    Public Property sKbez As String
        Get
            Return Me.m_sKbez
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sKbez = value
        End Set
    End Property

    ''' <summary>
    ''' Length 2. The setter rejects any other length and copies elements, so the object keeps this
    ''' same array for its whole life.
    ''' </summary>
    Private m_sBez(1) As String
    Public Property sBez As String()
        Get
            Return Me.m_sBez
        End Get
        Set(value As String())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_sBez.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_sBez, 0, value.Length)
        End Set
    End Property

#End Region

#Region " ISimpleCloneable "

    Public Function Clone() As TJSsystem Implements ISimpleCloneable(Of TJSsystem).Clone
        Dim result As New TJSsystem
        result.iDefault = Me.iDefault
        result.iDefaultAusEingabe = Me.iDefaultAusEingabe
        result.iDarstellung = Me.iDarstellung
        result.sKbez = Me.sKbez
        Utility.Clone(Me.sBez, result.sBez)
        Return result
    End Function

#End Region

End Class
End Namespace
