Option Explicit On
Option Strict On
Option Infer Off

Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Types

Namespace Types

''' <summary>
''' Informationen über die Stabkopplungen (ErwAbfr032).
''' </summary>
Public NotInheritable Class Kopplungsdaten
    Implements ISimpleCloneable(Of Kopplungsdaten)
    Implements ITransformable

#Region "Dateiebene"
    ''' <summary>
    ''' x-Koordinate des jeweiligen Blindrahmen-Ecks (Die erste Ecke wird hierbei
    ''' immer als Null angenommen)
    ''' </summary>
    Private m_ePx() As Single

    ''' <summary>
    ''' y-Koordinate des jeweiligen Blindrahmen-Ecks (Die erste Ecke wird hierbei
    ''' immer als Null angenommen)
    ''' </summary>
    Private m_ePy() As Single

    ''' <summary>
    ''' Verbundstabnummer des Blindrahmens
    ''' </summary>
    Private m_iVerbSnr() As Short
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
        ' ReDim with upper bound 2 gives three elements, indices 0 to 2. The setters and Clone
        ' depend on this fixed length.
        ReDim m_ePx(2)
        ReDim m_ePy(2)
        ReDim m_iVerbSnr(2)

        ' Every element starts at zero, so a new object holds three zero corners and zero bar
        ' numbers.
        Utility.Initialize(m_ePx, 0.0!)
        Utility.Initialize(m_ePy, 0.0!)
        Utility.Initialize(m_iVerbSnr, 0S)
    End Sub

    ''' <summary>
    ''' Konstruktor.
    ''' </summary>
    ''' <param name="transformation">
    ''' Transformationsbytes, die das Objekt repräsentieren.
    ''' </param>
    Public Sub New(ByVal transformation() As Byte)
        ' The arrays exist with three elements before Deserialize reads into them, as in the
        ' parameterless constructor but without the zeroing.
        ReDim Me.m_ePx(2)
        ReDim Me.m_ePy(2)
        ReDim Me.m_iVerbSnr(2)

        Me.Deserialize(transformation)
    End Sub
#End Region

#Region "Ereignisse"
#End Region

#Region "Allgemeine Eigenschaften"
    ''' <summary>
    ''' x-Koordinate des jeweiligen Blindrahmen-Ecks (Die erste Ecke wird hierbei
    ''' immer als Null angenommen)
    ''' </summary>
    Public Property ePx() As Single()
        Get
            ' This returns the stored array itself, not a copy, so writing into the returned array
            ' changes this object.
            Return Me.m_ePx
        End Get
        Set(ByVal value As Single())
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' The length must equal the stored one, which is three after construction. An array of
            ' another length throws instead of resizing the field.
            If (Me.m_ePx.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            ' The elements are copied into the existing array, so the caller's array is not kept
            ' and later changes to it do not reach this object.
            Array.Copy(value, Me.m_ePx, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' y-Koordinate des jeweiligen Blindrahmen-Ecks (Die erste Ecke wird hierbei
    ''' immer als Null angenommen)
    ''' </summary>
    Public Property ePy() As Single()
        Get
            Return Me.m_ePy
        End Get
        Set(ByVal value As Single())
            ' This follows the same rules as ePx: no Nothing, equal length, and the elements are
            ' copied.
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            If (Me.m_ePy.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, Me.m_ePy, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Verbundstabnummer des Blindrahmens
    ''' </summary>
    Public Property iVerbSnr() As Short()
        Get
            Return Me.m_iVerbSnr
        End Get
        Set(ByVal value As Short())
            ' This follows the same rules as ePx: no Nothing, equal length, and the elements are
            ' copied.
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            If (Me.m_iVerbSnr.Length <> value.Length) Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, Me.m_iVerbSnr, value.Length)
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
            Return Kopplungsdaten.s_Version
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
            ' The read order must match Serialize: ePx, ePy, then iVerbSnr.
            Utility.Deserialize(ar, Me.m_ePx)
            Utility.Deserialize(ar, Me.m_ePy)
            Utility.Deserialize(ar, Me.m_iVerbSnr)
        Finally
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
    Public Function Clone() As Kopplungsdaten Implements ISimpleCloneable(Of Kopplungsdaten).Clone
        Dim obj As New Kopplungsdaten()

        ' The new instance has three-element arrays, so Array.Copy throws if this instance holds
        ' longer arrays. Elements are copied, so the clone shares no array with the original.
        Array.Copy(Me.m_ePx, obj.m_ePx, Me.m_ePx.Length)
        Array.Copy(Me.m_ePy, obj.m_ePy, Me.m_ePy.Length)
        Array.Copy(Me.m_iVerbSnr, obj.m_iVerbSnr, Me.m_iVerbSnr.Length)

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
        ' This must cover the same three arrays that Serialize writes, because Serialize passes
        ' this total as the stream size.
        Return 0 + _
             Utility.SizeOf(Me.m_ePx) + _
             Utility.SizeOf(Me.m_ePy) + _
             Utility.SizeOf(Me.m_iVerbSnr)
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
        ' The write order must match Deserialize: ePx, ePy, then iVerbSnr.
        Dim ar As New ArchiveStream(Me.SizeOf())
        Dim res() As Byte = Nothing

        Try
            ar.WriteBytes(Utility.Serialize(Me.m_ePx))
            ar.WriteBytes(Utility.Serialize(Me.m_ePy))
            ar.WriteBytes(Utility.Serialize(Me.m_iVerbSnr))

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
