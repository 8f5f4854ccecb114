Option Explicit On
Option Strict On
Option Infer Off

Imports Telbetra.Framework.IO
Imports FStr = Telbetra.Construction.Text.FixedString
Imports Telbetra.Construction.Types

Namespace Types

''' <summary>
''' Festigkeitsrelevante Angaben zu den Lichtkanten.
''' </summary>
Public NotInheritable Class LichtKantenFeld
    Implements ISimpleCloneable(Of LichtKantenFeld)

#Region "Dateiebene"
    ''' <summary>
    ''' Elementnummer
    ''' </summary>
    Private m_iElemNr As Short

    ''' <summary>
    ''' Feldnummer in Richtung des Festigkeitsverlaufes
    ''' </summary>
    Private m_iFeldNr As Short

    ''' <summary>
    ''' Verbundnummer über dem Feld
    ''' </summary>
    Private m_iVerbund As Short

    ''' <summary>
    ''' Angabe einer Glasart
    ''' </summary>
    Private m_sGlasart As New FStr(6)

    ''' <summary>
    ''' Glasbezeichnung
    ''' </summary>
    Private m_sGlasBez As New FStr(30)

    ''' <summary>
    ''' Feldwirkende Glasdicke in mm
    ''' </summary>
    Private m_iDicke As Short

    ''' <summary>
    ''' Anzahl Glasscheiben
    ''' </summary>
    Private m_iAnz As Short

    ''' <summary>
    ''' Nummer des ersten Stabes im Element, der zum Feld beiträgt
    ''' </summary>
    Private m_iStart As Short

    ''' <summary>
    ''' Lastspielnummer
    ''' </summary>
    Private m_lLsgNr As Integer
#End Region

#Region "Laufzeitebene"
#End Region

#Region "Transformationsebene"
#End Region

#Region "Konstruktion und Destruktion"
    ''' <summary>
    ''' Konstruktor.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

#Region "Ereignisse"
#End Region

#Region "Allgemeine Eigenschaften"
    ''' <summary>
    ''' Elementnummer
    ''' </summary>
    Public Property iElemNr() As Short
        Get
            ' This class implements only cloning and not ITransformable, so it has no byte form of
            ' its own.
            Return Me.m_iElemNr
        End Get
        Set(ByVal value As Short)
            Me.m_iElemNr = value
        End Set
    End Property

    ''' <summary>
    ''' Feldnummer in Richtung des Festigkeitsverlaufes
    ''' </summary>
    Public Property iFeldNr() As Short
        Get
            Return Me.m_iFeldNr
        End Get
        Set(ByVal value As Short)
            Me.m_iFeldNr = value
        End Set
    End Property

    ''' <summary>
    ''' Verbundnummer über dem Feld
    ''' </summary>
    Public Property iVerbund() As Short
        Get
            Return Me.m_iVerbund
        End Get
        Set(ByVal value As Short)
            Me.m_iVerbund = value
        End Set
    End Property

    ''' <summary>
    ''' Angabe einer Glasart
    ''' </summary>
    Public Property sGlasart() As FStr
        Get
            ' This returns the stored fixed string itself, so changes made through it alter this
            ' object.
            Return Me.m_sGlasart
        End Get
        Set(ByVal value As FStr)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' A new fixed string of the stored width, six here, is built from value. The width
            ' never changes, and the given instance is not stored.
            Me.m_sGlasart = New FStr(Me.m_sGlasart.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Glasbezeichnung
    ''' </summary>
    Public Property sGlasBez() As FStr
        Get
            Return Me.m_sGlasBez
        End Get
        Set(ByVal value As FStr)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' This is the same as sGlasart, with the stored width of thirty kept.
            Me.m_sGlasBez = New FStr(Me.m_sGlasBez.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' Feldwirkende Glasdicke in mm
    ''' </summary>
    Public Property iDicke() As Short
        Get
            Return Me.m_iDicke
        End Get
        Set(ByVal value As Short)
            Me.m_iDicke = value
        End Set
    End Property

    ''' <summary>
    ''' Anzahl Glasscheiben
    ''' </summary>
    Public Property iAnz() As Short
        Get
            Return Me.m_iAnz
        End Get
        Set(ByVal value As Short)
            Me.m_iAnz = value
        End Set
    End Property

    ''' <summary>
    ''' Nummer des ersten Stabes im Element, der zum Feld beiträgt
    ''' </summary>
    Public Property iStart() As Short
        Get
            Return Me.m_iStart
        End Get
        Set(ByVal value As Short)
            Me.m_iStart = value
        End Set
    End Property

    ''' <summary>
    ''' Lastspielnummer
    ''' </summary>
    Public Property lLsgNr() As Integer
        Get
            Return Me.m_lLsgNr
        End Get
        Set(ByVal value As Integer)
            Me.m_lLsgNr = value
        End Set
    End Property
#End Region

#Region "Allgemeine Methoden"
#End Region

#Region "Serialisierung via ITransformable"
#End Region

#Region "Simples Clonen"
    ''' <summary>
    ''' Erstellt ein Clon-Objekt der aktuellen Istanz.
    ''' </summary>
    ''' <returns>
    ''' Clon der aktuellen Instanz.
    ''' </returns>
    Public Function Clone() As LichtKantenFeld Implements ISimpleCloneable(Of LichtKantenFeld).Clone
        ' The new object starts with its own empty fixed strings, which are replaced below.
        Dim obj As New LichtKantenFeld()

        obj.m_iElemNr = Me.m_iElemNr
        obj.m_iFeldNr = Me.m_iFeldNr
        obj.m_iVerbund = Me.m_iVerbund
        ' The fixed strings are reference objects, so they are cloned. Assigning them directly
        ' would let both objects share one instance.
        obj.m_sGlasart = Me.m_sGlasart.Clone()
        obj.m_sGlasBez = Me.m_sGlasBez.Clone()
        obj.m_iDicke = Me.m_iDicke
        obj.m_iAnz = Me.m_iAnz
        obj.m_iStart = Me.m_iStart
        obj.m_lLsgNr = Me.m_lLsgNr

        Return obj
    End Function
#End Region

#Region "Größe des Objekts"
#End Region

#Region "Serialisierung via User-Code"
#End Region
End Class

''' <summary>
''' Satznummer-Bereich in dem die Festigkeitsfelder gelesen werden müssen.
''' </summary>
Public NotInheritable Class LichtKantenSatz
    Implements ISimpleCloneable(Of LichtKantenSatz)
    Implements ITransformable

#Region "Dateiebene"
    ''' <summary>
    ''' erste Satznummer
    ''' </summary>
    Private m_iVon As Short

    ''' <summary>
    ''' letzte Satznummer
    ''' </summary>
    Private m_iBis As Short
#End Region

#Region "Laufzeitebene"
#End Region

#Region "Transformationsebene"
    ''' <summary>
    ''' Aktuelle Transformationsversion
    ''' </summary>
    Private Const s_Version As Integer = 1
#End Region

#Region "Konstruktion und Destruktion"
    ''' <summary>
    ''' Konstruktor.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Konstruktor.
    ''' </summary>
    ''' <param name="transformation">
    ''' Transformationsbytes, die das Objekt repräsentieren.
    ''' </param>
    Public Sub New(ByVal transformation() As Byte)
        ' The bytes are read in the order Serialize writes them: iVon, then iBis.
        Me.Deserialize(transformation)
    End Sub
#End Region

#Region "Ereignisse"
#End Region

#Region "Allgemeine Eigenschaften"
    ''' <summary>
    ''' erste Satznummer
    ''' </summary>
    Public Property iVon() As Short
        Get
            Return Me.m_iVon
        End Get
        Set(ByVal value As Short)
            ' Neither the setters nor Deserialize check that iVon is at most iBis; any Short is
            ' stored as given.
            Me.m_iVon = value
        End Set
    End Property

    ''' <summary>
    ''' letzte Satznummer
    ''' </summary>
    Public Property iBis() As Short
        Get
            Return Me.m_iBis
        End Get
        Set(ByVal value As Short)
            Me.m_iBis = value
        End Set
    End Property
#End Region

#Region "Allgemeine Methoden"
#End Region

#Region "Serialisierung via ITransformable"
    ''' <summary>
    ''' Version der Transformation, so dass die Fälle mehrerer Versionen gepflegt werden können.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return LichtKantenSatz.s_Version
        End Get
    End Property

    ''' <summary>
    ''' Deserialisiert das Objekt.
    ''' </summary>
    ''' <param name="transformation">
    ''' Transformationsbytes, die das Objekt repräsentieren.
    ''' </param>
    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim ar As New ArchiveStream(transformation)

        Try
            ' The read order must match Serialize: iVon, then iBis.
            Utility.Deserialize(ar, Me.m_iVon)
            Utility.Deserialize(ar, Me.m_iBis)
        Finally
            ar.Flush()
            ' The stream is closed even when a read fails. Fields read before the failure keep
            ' their new values.
            ar.Close()
        End Try
    End Sub
#End Region

#Region "Simples Clonen"
    ''' <summary>
    ''' Erstellt ein Clon-Objekt der aktuellen Istanz.
    ''' </summary>
    ''' <returns>
    ''' Clon der aktuellen Instanz.
    ''' </returns>
    Public Function Clone() As LichtKantenSatz Implements ISimpleCloneable(Of LichtKantenSatz).Clone
        Dim obj As New LichtKantenSatz()

        obj.m_iVon = Me.m_iVon
        obj.m_iBis = Me.m_iBis

        Return obj
    End Function
#End Region

#Region "Größe des Objekts"
    ''' <summary>
    ''' Liefert die Größe des Objektes (inklusive Subobjekte).
    ''' </summary>
    ''' <returns>
    ''' Größe des Objektes in Bytes.
    ''' </returns>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' The total covers the two Short fields, the same ones Serialize writes.
        Return 0 + _
             Utility.SizeOf(Me.m_iVon) + _
             Utility.SizeOf(Me.m_iBis)
    End Function
#End Region

#Region "Serialisierung via User-Code"
    ''' <summary>
    ''' Liefert die Serialisierung des Objektes.
    ''' </summary>
    ''' <returns>
    ''' Transformationsbytes, die das Objekt repräsentieren.
    ''' </returns>
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created with the size from SizeOf. Keep the fields written below in step
        ' with SizeOf and with the read order in Deserialize.
        Dim ar As New ArchiveStream(Me.SizeOf())
        Dim res() As Byte = Nothing

        Try
            ar.WriteBytes(Utility.Serialize(Me.m_iVon))
            ar.WriteBytes(Utility.Serialize(Me.m_iBis))

            ' Ergebnisbytes liefern
            res = ar.ToArray()
        Finally
            ar.Flush()
            ar.Close()
        End Try

        Return res
    End Function
#End Region
End Class

''' <summary>
''' Festigkeitsrelevante Angaben zu den Lichtkanten.
''' </summary>
Public NotInheritable Class LichtKantenSeite
    Implements ISimpleCloneable(Of LichtKantenSeite)

#Region "Dateiebene"
    ''' <summary>
    ''' Koordinaten und Profiltyp
    ''' </summary>
    Private m_tKoord As New echtkoord

    ''' <summary>
    ''' Koordinaten der Glaskante im Grundmaterial
    ''' </summary>
    Private m_tGlasK As New echtkoord

    ''' <summary>
    ''' Koordinatenverschiebung des Profiles zum Bezugsstab
    ''' </summary>
    Private m_eMpx As Single

    ''' <summary>
    ''' Koordinatenverschiebung des Profiles zum Bezugsstab
    ''' </summary>
    Private m_eMpy As Single

    ''' <summary>
    ''' Profiltyp
    ''' </summary>
    Private m_iProfTyp As Short

    ''' <summary>
    ''' Art der Befestigung 0=angeschraubt 1=aufgesteckt
    ''' </summary>
    Private m_yBogen As Byte

    ''' <summary>
    ''' Angabe des Materials 0=Holz 1=Aluprofil
    ''' </summary>
    Private m_yTyp As Byte

    ''' <summary>
    ''' Falzcode
    ''' </summary>
    Private m_sFalz As New FStr(11)
#End Region

#Region "Laufzeitebene"
#End Region

#Region "Transformationsebene"
#End Region

#Region "Konstruktion und Destruktion"
    ''' <summary>
    ''' Konstruktor.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

#Region "Ereignisse"
#End Region

#Region "Allgemeine Eigenschaften"
    ''' <summary>
    ''' Koordinaten und Profiltyp
    ''' </summary>
    Public Property tKoord() As echtkoord
        Get
            ' This returns the stored record itself, so changes made through it alter this object.
            Return Me.m_tKoord
        End Get
        Set(ByVal value As echtkoord)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' The given instance is stored as it is, unlike the fixed-string setters, which build
            ' a new string. Changes the caller makes to it afterwards show up here.
            Me.m_tKoord = value
        End Set
    End Property

    ''' <summary>
    ''' Koordinaten der Glaskante im Grundmaterial
    ''' </summary>
    Public Property tGlasK() As echtkoord
        Get
            Return Me.m_tGlasK
        End Get
        Set(ByVal value As echtkoord)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' The given instance is stored as it is, the same as tKoord, so the caller and this
            ' object hold one record.
            Me.m_tGlasK = value
        End Set
    End Property

    ''' <summary>
    ''' Koordinatenverschiebung des Profiles zum Bezugsstab
    ''' </summary>
    Public Property eMpx() As Single
        Get
            Return Me.m_eMpx
        End Get
        Set(ByVal value As Single)
            Me.m_eMpx = value
        End Set
    End Property

    ''' <summary>
    ''' Koordinatenverschiebung des Profiles zum Bezugsstab
    ''' </summary>
    Public Property eMpy() As Single
        Get
            Return Me.m_eMpy
        End Get
        Set(ByVal value As Single)
            Me.m_eMpy = value
        End Set
    End Property

    ''' <summary>
    ''' Profiltyp
    ''' </summary>
    Public Property iProfTyp() As Short
        Get
            Return Me.m_iProfTyp
        End Get
        Set(ByVal value As Short)
            Me.m_iProfTyp = value
        End Set
    End Property

    ''' <summary>
    ''' Art der Befestigung 0=angeschraubt 1=aufgesteckt
    ''' </summary>
    Public Property yBogen() As Byte
        Get
            Return Me.m_yBogen
        End Get
        Set(ByVal value As Byte)
            ' There is no range check: values other than 0 and 1 are stored as given.
            Me.m_yBogen = value
        End Set
    End Property

    ''' <summary>
    ''' Angabe des Materials 0=Holz 1=Aluprofil
    ''' </summary>
    Public Property yTyp() As Byte
        Get
            Return Me.m_yTyp
        End Get
        Set(ByVal value As Byte)
            ' There is no range check: values other than 0 and 1 are stored as given.
            Me.m_yTyp = value
        End Set
    End Property

    ''' <summary>
    ''' Falzcode
    ''' </summary>
    Public Property sFalz() As FStr
        Get
            ' This returns the stored fixed string itself, so changes made through it alter this
            ' object.
            Return Me.m_sFalz
        End Get
        Set(ByVal value As FStr)
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' A new fixed string of the stored width, eleven here, is built from value, so the
            ' field width stays fixed.
            Me.m_sFalz = New FStr(Me.m_sFalz.Length, value)
        End Set
    End Property
#End Region

#Region "Allgemeine Methoden"
#End Region

#Region "Serialisierung via ITransformable"
#End Region

#Region "Simples Clonen"
    ''' <summary>
    ''' Erstellt ein Clon-Objekt der aktuellen Istanz.
    ''' </summary>
    ''' <returns>
    ''' Clon der aktuellen Instanz.
    ''' </returns>
    Public Function Clone() As LichtKantenSeite Implements ISimpleCloneable(Of LichtKantenSeite).Clone
        Dim obj As New LichtKantenSeite()

        ' The reference fields go through their own Clone methods instead of being assigned, so
        ' the copy holds the objects those methods return.
        obj.m_tKoord = Me.m_tKoord.Clone()
        obj.m_tGlasK = Me.m_tGlasK.Clone()
        ' The remaining fields are value types and are copied directly.
        obj.m_eMpx = Me.m_eMpx
        obj.m_eMpy = Me.m_eMpy
        obj.m_iProfTyp = Me.m_iProfTyp
        obj.m_yBogen = Me.m_yBogen
        obj.m_yTyp = Me.m_yTyp
        obj.m_sFalz = Me.m_sFalz.Clone()

        Return obj
    End Function
#End Region

#Region "Größe des Objekts"
#End Region

#Region "Serialisierung via User-Code"
#End Region
End Class

End Namespace
