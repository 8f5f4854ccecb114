Option Explicit On
Option Strict On
Option Infer Off

Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Types

Namespace Types

''' <summary>
''' Sammlung der Stabstumpfschnitte der Verrechnung.
''' </summary>
Public NotInheritable Class koordsammlung
    Implements ISimpleCloneable(Of koordsammlung)
    Implements ITransformable

#Region "Dateiebene"
    ''' <summary>
    ''' Kennung des Stabstumpfes
    ''' </summary>
    Private m_kennung As Char

    ''' <summary>
    ''' Koordinate des Schnittes
    ''' </summary>
    Private m_koord As Short

    ''' <summary>
    ''' Rahmennummer, der der Stab zugeordnet wird
    ''' </summary>
    Private m_bldrnr As Short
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
        ' The bytes are read in the order Serialize writes them: kennung, koord, then bldrnr.
        Me.Deserialize(transformation)
    End Sub
#End Region

#Region "Ereignisse"
#End Region

#Region "Allgemeine Eigenschaften"
    ''' <summary>
    ''' Kennung des Stabstumpfes
    ''' </summary>
    Public Property kennung As Char
        Get
            Return Me.m_kennung
        End Get
        Set(ByVal value As Char)
            Me.m_kennung = value
        End Set
    End Property

    ''' <summary>
    ''' Koordinate des Schnittes
    ''' </summary>
    Public Property koord As Short
        Get
            Return Me.m_koord
        End Get
        Set(ByVal value As Short)
            Me.m_koord = value
        End Set
    End Property

    ''' <summary>
    ''' Rahmennummer, der der Stab zugeordnet wird
    ''' </summary>
    Public Property bldrnr As Short
        Get
            Return Me.m_bldrnr
        End Get
        Set(ByVal value As Short)
            Me.m_bldrnr = value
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
            Return koordsammlung.s_Version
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
            ' The read order must match the write order in Serialize. Changing one without the
            ' other shifts every later field.
            Utility.Deserialize(ar, Me.m_kennung)
            Utility.Deserialize(ar, Me.m_koord)
            Utility.Deserialize(ar, Me.m_bldrnr)
        Finally
            ' This runs even when a read fails. The exception still propagates, and fields read
            ' before the failure keep their new values.
            ar.Flush()
            ar.Close()
        End Try
    End Sub
#End Region

#Region "Simples Clonen"
    ''' <summary>
    ''' Erstellt ein Clon-Objekt der aktuellen Instanz.
    ''' </summary>
    ''' <returns>
    ''' Clon der aktuellen Instanz.
    ''' </returns>
    Public Function Clone() As koordsammlung Implements ISimpleCloneable(Of koordsammlung).Clone
        ' All three fields are value types, so copying them gives a fully independent object.
        Dim obj As New koordsammlung()

        obj.m_kennung = Me.m_kennung
        obj.m_koord = Me.m_koord
        obj.m_bldrnr = Me.m_bldrnr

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
        ' This must list the same fields as Serialize, because Serialize passes this total as the
        ' stream size.
        Return 0 + _
             Utility.SizeOf(Me.m_kennung) + _
             Utility.SizeOf(Me.m_koord) + _
             Utility.SizeOf(Me.m_bldrnr)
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
            ar.WriteBytes(Utility.Serialize(Me.m_kennung))
            ar.WriteBytes(Utility.Serialize(Me.m_koord))
            ar.WriteBytes(Utility.Serialize(Me.m_bldrnr))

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

End Namespace
