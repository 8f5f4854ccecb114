' Holds one variant record: a profile pointer, execution and variant numbers, price data, order
' codes, and a fixed array of five TKSbaugruppenDichtVarDichtung entries. The constructor fills
' that array through Utility.Initialize. The tEA setter checks that a new array also has five
' entries and then copies its element references in. Clone copies the scalar fields directly and
' hands the entry array to Utility.Clone.
Imports Telbetra.Framework
Namespace Types
    ''' <summary>
    ''' Repräsentiert eine Anzahl Dichtungen, die für eine Profilausführung 
    ''' vorrätig sein müssen.
    ''' </summary>
    Public NotInheritable Class TKSbaugruppenDichtVar
        Implements ISimpleCloneable(Of TKSbaugruppenDichtVar)

        Private m_iPtrProf As Short
        Private m_iAusfNr As Short
        Private m_iVarNr As Short
        ''' <summary>
        ''' Upper bound 4, so five entries. The length stays fixed for the object's life because the
        ''' setter copies into this array instead of replacing it.
        ''' </summary>
        Private m_tEA(4) As TKSbaugruppenDichtVarDichtung
        Private m_ePreis As Single
        Private m_eRabatt As Single
        Private m_iDoppelteilNr As Short
        Private m_bExist As Boolean
        Private m_iPreisberechnung As Short
        Private m_ySteuerkode As Byte
        Private m_sPrGrp As String = String.Empty
        Private m_sRabattGrp As String = String.Empty
        Private m_sBestellkode As String = String.Empty
        Private m_sBestellNr As String = String.Empty

        ''' <summary>
        ''' Declared arrays of a class type start with Nothing in every element. Initialize is
        ''' called here without a default value, unlike the calls in TKSausfuehrungProfil.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Of TKSbaugruppenDichtVarDichtung)(Me.tEA)
        End Sub

        Public Property iPtrProf() As Short
            Get
                Return Me.m_iPtrProf
            End Get
            Set(ByVal value As Short)
                Me.m_iPtrProf = value
            End Set
        End Property

        Public Property iAusfNr() As Short
            Get
                Return Me.m_iAusfNr
            End Get
            Set(ByVal value As Short)
                Me.m_iAusfNr = value
            End Set
        End Property

        Public Property iVarNr() As Short
            Get
                Return Me.m_iVarNr
            End Get
            Set(ByVal value As Short)
                Me.m_iVarNr = value
            End Set
        End Property

        ''' <summary>
        ''' The setter copies references, not objects. After tEA = arr, the five stored entries are
        ''' the same objects as in arr, so changing one of them through arr also changes this
        ''' record. Nothing elements are not checked and are copied in as Nothing.
        ''' </summary>
        Public Property tEA() As TKSbaugruppenDichtVarDichtung()
            Get
                Return Me.m_tEA
            End Get
            Set(ByVal value As TKSbaugruppenDichtVarDichtung())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only five-element arrays pass. A shorter one throws before anything is copied.
                If (Me.m_tEA.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, Me.m_tEA, value.Length)
            End Set
        End Property

        Public Property ePreis() As Single
            Get
                Return Me.m_ePreis
            End Get
            Set(ByVal value As Single)
                Me.m_ePreis = value
            End Set
        End Property

        Public Property eRabatt() As Single
            Get
                Return Me.m_eRabatt
            End Get
            Set(ByVal value As Single)
                Me.m_eRabatt = value
            End Set
        End Property

        Public Property iDoppelteilNr() As Short
            Get
                Return Me.m_iDoppelteilNr
            End Get
            Set(ByVal value As Short)
                Me.m_iDoppelteilNr = value
            End Set
        End Property

        ''' <summary>
        ''' A stored flag only; no other member of this class reads or sets it.
        ''' </summary>
        Public Property bExist() As Boolean
            Get
                Return Me.m_bExist
            End Get
            Set(ByVal value As Boolean)
                Me.m_bExist = value
            End Set
        End Property

        Public Property iPreisberechnung() As Short
            Get
                Return Me.m_iPreisberechnung
            End Get
            Set(ByVal value As Short)
                Me.m_iPreisberechnung = value
            End Set
        End Property

        Public Property ySteuerkode() As Byte
            Get
                Return Me.m_ySteuerkode
            End Get
            Set(ByVal value As Byte)
                Me.m_ySteuerkode = value
            End Set
        End Property

        Public Property sPrGrp() As String
            Get
                Return Me.m_sPrGrp
            End Get
            Set(ByVal value As String)
                ' Scalar strings start as String.Empty and reject Nothing here, so Clone can pass
                ' them through the setters without a check.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sPrGrp = value
            End Set
        End Property

        Public Property sRabattGrp() As String
            Get
                Return Me.m_sRabattGrp
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sRabattGrp = value
            End Set
        End Property

        Public Property sBestellkode() As String
            Get
                Return Me.m_sBestellkode
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBestellkode = value
            End Set
        End Property

        Public Property sBestellNr() As String
            Get
                Return Me.m_sBestellNr
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                Me.m_sBestellNr = value
            End Set
        End Property

        ''' <summary>
        ''' The copy follows the order of the declarations, and all fourteen fields are carried
        ''' over.
        ''' </summary>
        Public Function Clone() As TKSbaugruppenDichtVar Implements ISimpleCloneable(Of TKSbaugruppenDichtVar).Clone
            Dim kopie As New TKSbaugruppenDichtVar()

            kopie.iPtrProf = Me.iPtrProf
            kopie.iAusfNr = Me.iAusfNr
            kopie.iVarNr = Me.iVarNr
            ' The target is kopie's own five-element array, created by its constructor.
            ' Utility.Clone receives it together with the source array.
            Utility.Clone(Of TKSbaugruppenDichtVarDichtung)(Me.tEA, kopie.tEA)
            kopie.ePreis = Me.ePreis
            kopie.eRabatt = Me.eRabatt
            kopie.iDoppelteilNr = Me.iDoppelteilNr
            kopie.bExist = Me.bExist
            kopie.iPreisberechnung = Me.iPreisberechnung
            kopie.ySteuerkode = Me.ySteuerkode
            kopie.sPrGrp = Me.sPrGrp
            kopie.sRabattGrp = Me.sRabattGrp
            kopie.sBestellkode = Me.sBestellkode
            kopie.sBestellNr = Me.sBestellNr

            Return kopie
        End Function

    End Class
End Namespace
