' Holds four ident numbers that stand in for the ones being checked, plus an index for when an
' ident number is ambiguous. The array always has four entries, because the setter copies values
' into it rather than replacing it. Serialize and Deserialize handle the array first and iIdx
' second, and SizeOf gives the total used to presize the stream.
Imports Telbetra.Framework

Namespace Types
''' <summary>Enthält die zutreffenden Identnummern wenn diese für eine Bearbeitung ermittelt wurden</summary>
''' <remarks>Zutreffende Meldung wird bei der Konstruktionsauswahl ermittelt, wenn eine anzulegende IdentNr 
''' bereits vorhanden ist, dies ist zB bei DK-Fälzen innerhalb einer Elementliste, möglich
''' </remarks>
Public NotInheritable Class ZutreffendeMeldung
    Implements ISimpleCloneable(Of ZutreffendeMeldung)
    Implements ITransformable

#Region "Members"
    ''' <summary>
    ''' New Short(3) gives indices 0 to 3, which makes four entries.
    ''' </summary>
    Private m_iIdNr As Short() = New Short(3) {}

    '''<summary>Enthält die Ident-Nummer die anstelle der zu prüfenden zutreffen</summary>
    Public Property iIdNr As Short()
        Get
            Return m_iIdNr
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' An array of any length other than four is refused. Values are copied so the internal
            ' array is kept, and because the getter hands out that live array, writes into it
            ' change this object.
            If m_iIdNr.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(value, m_iIdNr, value.Length)
        End Set
    End Property
    '''<summary>Enthält den Index bei Mehrdeutigkeit einer Ident-Nummer</summary>
    Public Property iIdx As Short
#End Region

#Region "ITransformable Members"
    Private Const s_Version As Integer = 1
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
#End Region

    Sub New()
        Call Utility.Initialize(iIdNr, CType(0, Short))
    End Sub
    Sub New(transformation As Byte())
        Deserialize(transformation)
    End Sub
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream = New IO.ArchiveStream(transformation)
        Try
            ' The array is read first and iIdx second, the order Serialize writes them.
            Call Utility.Deserialize(Of Short)(stream, iIdNr)
            Call Utility.Deserialize(stream, iIdx)
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Sub
    Public Function Clone() As ZutreffendeMeldung Implements ISimpleCloneable(Of ZutreffendeMeldung).Clone
        Dim copy = New ZutreffendeMeldung()
        ' Copies the four entries rather than the reference, so the clone's array is independent
        ' of this one.
        Array.Copy(Me.iIdNr, copy.iIdNr, iIdNr.Length)
        copy.iIdx = Me.iIdx
        Return copy
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Return (0) + Utility.SizeOf(iIdNr) + Utility.SizeOf(iIdx)
    End Function
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim stream = New IO.ArchiveStream(SizeOf())
        Try
            stream.WriteBytes(Utility.Serialize(iIdNr))
            stream.WriteBytes(Utility.Serialize(iIdx))
            Return stream.ToArray
        Finally
            stream.Flush()
            stream.Close()
        End Try
    End Function
End Class
End Namespace
