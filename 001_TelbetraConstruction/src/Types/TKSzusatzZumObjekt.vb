' Holds a group of Int16, Char, Byte and String values that travel together and can be duplicated.
' Unlike the ITransformable types, it offers only Clone and has no byte form. The four string
' fields start as String.Empty, and their setters reject Nothing, so none of those properties ever
' returns Nothing. Clone builds the copy through an object initializer, which runs every setter,
' so the copy goes through the same checks. Strings are immutable, so the copy may refer to the
' same string instances as the source.
Option Explicit On
Option Strict On


Namespace Types

    Public NotInheritable Class TKSzusatzZumObjekt
        Implements ISimpleCloneable(Of TKSzusatzZumObjekt)

        Private m_iStdPtr As Int16
        Private m_iPtrZus As Int16
        Private m_iOperator As Int16
        Private m_iLieferArt As Int16
        ''' <summary>
        ''' A Char field defaults to ChrW(0), not a space, until it is set.
        ''' </summary>
        Private m_sProfArt As Char
        Private m_yWinkel As Byte
        Private m_yLage As Byte
        ''' <summary>
        ''' Starts as String.Empty rather than Nothing, so the non-null rule holds from construction
        ''' onward.
        ''' </summary>
        Private m_sFormel As String = String.Empty
        Private m_sOnline As String = String.Empty
        Private m_sEigenKey As String = String.Empty
        Private m_sEigenWert As String = String.Empty


        Public Property iStdPtr() As Int16
            Get
                Return m_iStdPtr
            End Get
            Set(ByVal value As Int16)
                m_iStdPtr = value
            End Set
        End Property

        Public Property iPtrZus() As Int16
            Get
                Return m_iPtrZus
            End Get
            Set(ByVal value As Int16)
                m_iPtrZus = value
            End Set
        End Property

        Public Property iOperator() As Int16
            Get
                Return m_iOperator
            End Get
            Set(ByVal value As Int16)
                m_iOperator = value
            End Set
        End Property

        Public Property iLieferArt() As Int16
            Get
                Return m_iLieferArt
            End Get
            Set(ByVal value As Int16)
                m_iLieferArt = value
            End Set
        End Property

        Public Property sProfArt() As Char
            Get
                Return m_sProfArt
            End Get
            Set(ByVal value As Char)
                m_sProfArt = value
            End Set
        End Property

        Public Property yWinkel() As Byte
            Get
                Return m_yWinkel
            End Get
            Set(ByVal value As Byte)
                m_yWinkel = value
            End Set
        End Property

        Public Property yLage() As Byte
            Get
                Return m_yLage
            End Get
            Set(ByVal value As Byte)
                m_yLage = value
            End Set
        End Property

        Public Property sFormel() As String
            Get
                Return m_sFormel
            End Get
            Set(ByVal value As String)
                ' Rejecting Nothing keeps the field non-null. An empty string is still accepted.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sFormel = value
            End Set
        End Property

        Public Property sOnline() As String
            Get
                Return m_sOnline
            End Get
            Set(ByVal value As String)
                ' Same rule as sFormel: Nothing throws ArgumentNullException and leaves the old
                ' value in place.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sOnline = value
            End Set
        End Property

        Public Property sEigenKey() As String
            Get
                Return m_sEigenKey
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sEigenKey = value
            End Set
        End Property

        Public Property sEigenWert() As String
            Get
                Return m_sEigenWert
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sEigenWert = value
            End Set
        End Property


        ''' <summary>
        ''' Erstellt eine Duplikat des aktuellen Objekts.
        ''' </summary>
        Public Function Clone() As TKSzusatzZumObjekt Implements ISimpleCloneable(Of TKSzusatzZumObjekt).Clone
            ' Every property is copied, including sEigenWert on the continued line. A field added
            ' to the class but not listed here keeps its default value in the clone.
            Return (New TKSzusatzZumObjekt With {.iStdPtr = iStdPtr, .iPtrZus = iPtrZus, .iOperator = iOperator, .iLieferArt = iLieferArt, .sProfArt = sProfArt, .yWinkel = yWinkel, .yLage = yLage, .sFormel = sFormel, .sOnline = sOnline, .sEigenKey = sEigenKey, _
                                    .sEigenWert = sEigenWert})
        End Function

    End Class

End Namespace
