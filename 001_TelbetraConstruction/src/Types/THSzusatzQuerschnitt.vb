Option Strict On
Option Explicit On
Option Infer Off 

Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class THSzusatzQuerschnitt
        Implements ISimpleCloneable(Of THSzusatzQuerschnitt)

#Region "Memberdeklarationen"

        ''' <summary>
        ''' iStdPtr is a plain Short with no range check, starting at 0.
        ''' </summary>
        Private m_iStdPtr As Short
        Private m_sBez As String = System.String.Empty
        Private m_sFormel As String = System.String.Empty

#End Region

#Region "Eigenschaften"

        Public Property iStdPtr() As Short
            Get
                Return m_iStdPtr
            End Get
            Set(ByVal Value As Short)
                m_iStdPtr = Value
            End Set
        End Property

        Public Property sBez() As String
            Get
                Return m_sBez
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sBez = Value
            End Set
        End Property

        Public Property sFormel() As String
            Get
                Return m_sFormel
            End Get
            Set(ByVal Value As String)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_sFormel = Value
            End Set
        End Property


#End Region

#Region "ISimpleCloneable(Of THSzusatzQuerschnitt) Member"

        ''' <summary>
        ''' Builds the copy through the setters with an object initializer; sharing the string
        ''' references suffices because .NET strings are immutable, so changing the copy's text
        ''' replaces its reference and leaves the source alone.
        ''' </summary>
        Public Function Clone() As THSzusatzQuerschnitt Implements ISimpleCloneable(Of THSzusatzQuerschnitt).Clone
            Return New THSzusatzQuerschnitt With _
                   { _
                   .iStdPtr = Me.iStdPtr, _
                   .sBez = Me.sBez, _
                   .sFormel = Me.sFormel _
                   }
        End Function

#End Region

    End Class

End Namespace
