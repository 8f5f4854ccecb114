' Holds one list entry: a Short position, a Short count and two strings naming a box system and a
' box. Unlike most records in this document, the string fields have no initializer and no null
' check, so they are Nothing until assigned and may be set to Nothing. Clone copies all four
' values through an object initializer.
Namespace Types
    Public NotInheritable Class TRSlisteprofilekasten
        Implements ISimpleCloneable(Of TRSlisteprofilekasten)
        '------------------------------------------------------------------------------------------------------------------------
        Private m_iPtr As Short                   ' Artikel-Pointer in Tabelle
        ''' <summary>
        ''' Defaults to 0 and is stored unchecked; nothing here relates it to iPtr.
        ''' </summary>
        Private m_iAnz As Short                   ' Anzahl
        ''' <summary>
        ''' Without an initializer this starts as Nothing, and the setter below also accepts
        ''' Nothing, so readers must allow for it.
        ''' </summary>
        Private m_sKastensystem As String  ' uvp.Artikelsystem
        Private m_sKasten As String  ' uvp.Artikel

        '------------------------------------------------------------------------------------------------------------------------
        Public Property iPtr() As Short
            Get
                Return Me.m_iPtr
            End Get
            Set(value As Short)
                Me.m_iPtr = value
            End Set
        End Property

        '------------------------------------------------------------------------------------------------------------------------
        Public Property iAnz() As Short
            Get
                Return Me.m_iAnz
            End Get
            Set(value As Short)
                Me.m_iAnz = value
            End Set
        End Property

        '------------------------------------------------------------------------------------------------------------------------
        Public Property sKastensystem() As String
            Get
                Return Me.m_sKastensystem
            End Get
            Set(value As String)
                ' Stores the value exactly as given, including Nothing or an empty string, with no
                ' trimming or length check.
                Me.m_sKastensystem = value
            End Set
        End Property

        '------------------------------------------------------------------------------------------------------------------------
        Public Property sKasten() As String
            Get
                Return Me.m_sKasten
            End Get
            Set(value As String)
                Me.m_sKasten = value
            End Set
        End Property
        '------------------------------------------------------------------------------------------------------------------------
        Public Function Clone() As TRSlisteprofilekasten Implements ISimpleCloneable(Of TRSlisteprofilekasten).Clone
            ' The initializer assigns through the setters. Because these setters have no null
            ' check, Nothing strings are copied as Nothing without error, and since strings are
            ' immutable, sharing the references leaves the clone independent.
            Return New TRSlisteprofilekasten With
                   {
                       .iPtr = Me.iPtr,
                       .iAnz = Me.iAnz,
                       .sKastensystem = Me.sKastensystem,
                       .sKasten = Me.sKasten
                   }
        End Function
    End Class
End Namespace
