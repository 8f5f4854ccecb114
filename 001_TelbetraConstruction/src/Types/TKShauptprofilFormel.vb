' Holds one record of numeric, flag and text values as a mutable object that can be duplicated
' with Clone. The numeric and Boolean properties are auto-implemented and accept any value of
' their type. The five string properties refuse Nothing and start as String.Empty, so none of them
' ever returns Nothing. Clone builds a new instance through the parameterless constructor and
' copies each property across, giving an object that shares no mutable state with its source.
Namespace Types
    Public NotInheritable Class TKShauptprofilFormel
        Implements ISimpleCloneable(Of TKShauptprofilFormel)

#Region "Eigenschaften"

        ''' <summary>
        ''' These eight auto-properties start at zero or False on a new instance and have no range
        ''' checks, so eWert and eMaxDiff may hold any Single, including negative values or NaN.
        ''' </summary>
        Public Property eWert As Single
        Public Property eMaxDiff As Single
        Public Property iPtrFormel As Short
        Public Property iLage As Short
        Public Property bDickePruefen As Boolean
        Public Property bNurGleicheVerb As Boolean
        Public Property yFormel As Byte
        Public Property yWas As Byte

        Private m_sKbez As String = String.Empty
        Public Property sKbez As String
            Get
                Return m_sKbez
            End Get
            Set(value As String)
                ' Throwing here instead of storing Nothing keeps the String.Empty default in
                ' force, so code reading sKbez can call string members on it without a null test;
                ' the same guard repeats for the other four strings.
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sKbez = value
            End Set
        End Property

        Private m_sVerbKz As String = String.Empty
        Public Property sVerbKz As String
            Get
                Return m_sVerbKz
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sVerbKz = value
            End Set
        End Property

        Private m_sVerbGP As String = String.Empty
        Public Property sVerbGP As String
            Get
                Return m_sVerbGP
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sVerbGP = value
            End Set
        End Property

        Private m_sAnschnitt As String = String.Empty
        Public Property sAnschnitt As String
            Get
                Return m_sAnschnitt
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sAnschnitt = value
            End Set
        End Property

        Private m_sAbschnitt As String = String.Empty
        Public Property sAbschnitt As String
            Get
                Return m_sAbschnitt
            End Get
            Set(value As String)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                m_sAbschnitt = value
            End Set
        End Property

#End Region


#Region "Warum hier in der Klasse ? ! ! !"
        ''' <summary>
        ''' Strings are immutable, so copying their references is enough to make the copy
        ''' independent. The values pass through the setters, and their null guards cannot fire
        ''' because the getters never return Nothing.
        ''' </summary>
        Public Function Clone() As TKShauptprofilFormel Implements ISimpleCloneable(Of TKShauptprofilFormel).Clone
            Dim rReturn As New TKShauptprofilFormel

            rReturn.eWert = eWert
            rReturn.eMaxDiff = eMaxDiff
            rReturn.iPtrFormel = iPtrFormel
            rReturn.iLage = iLage
            rReturn.bDickePruefen = bDickePruefen
            rReturn.bNurGleicheVerb = bNurGleicheVerb
            rReturn.yFormel = yFormel
            rReturn.yWas = yWas
            rReturn.sKbez = sKbez
            rReturn.sVerbKz = sVerbKz
            rReturn.sVerbGP = sVerbGP
            rReturn.sAnschnitt = sAnschnitt
            rReturn.sAbschnitt = sAbschnitt

            Return rReturn
        End Function
#End Region

    End Class
End Namespace
