' Holds the header data of a Nut-Falz job as seven object fields and converts it to and from a
' flat byte array. Serialize asks SizeOf for the total length, creates an ArchiveStream with that
' size and writes the fields one after another. Deserialize reads them back in exactly the same
' order, straight into the backing fields. That shared order in SizeOf, Serialize and Deserialize
' is the byte layout, so all three must be changed together. Clone builds a fresh instance whose
' fields are clones of this one's.
Namespace Types
''' <summary>
''' Nut-Falz Kopfdaten
''' </summary>
Public NotInheritable Class UMNutFalzKopf : Implements ISimpleCloneable(Of UMNutFalzKopf), ITransformable

    'Constructor
    ' Default
    Public Sub New()
    End Sub
    ' Serialisierung
    Public Sub New(ByVal transformation() As Byte)
        ' Field initializers run before this call, so every backing field already holds an object
        ' for Deserialize to fill. Any exception raised while reading propagates out of the
        ' constructor.
        Me.Deserialize(transformation)
    End Sub

    ' Attribute: iAnzBlock
    Private m_iAnzBlock As New Byte2()
    ''' <summary>
    ''' Anzahl zu fertigender Teile
    ''' </summary>
    Public Property iAnzBlock() As Byte2
        Get
            ' Returns the stored object itself, so changes made through the returned reference
            ' alter this instance and what Serialize later writes.
            Return Me.m_iAnzBlock
        End Get
        Set(ByVal value As Byte2)
            ' Nothing is rejected so that SizeOf, Serialize and Clone can rely on every field
            ' being set. The value is stored by reference, not copied.
            If value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            Else
                Me.m_iAnzBlock = value
            End If
        End Set
    End Property

    ' Attribute: sBockPfosten
    Private m_sBockPfosten As New Byte1()
    ''' <summary>
    ''' Gesamtprofilbreite
    ''' </summary>
    Public Property sBockPfosten() As Byte1
        Get
            Return Me.m_sBockPfosten
        End Get
        Set(ByVal value As Byte1)
            If value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            Else
                Me.m_sBockPfosten = value
            End If
        End Set
    End Property

    ' Attribute: eNormAx
    Private m_eNormAx As New Byte4()
    ''' <summary>
    ''' Bezugspunkt X
    ''' </summary>
    Public Property eNormAx() As Byte4
        Get
            Return Me.m_eNormAx
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            Else
                Me.m_eNormAx = value
            End If
        End Set
    End Property

    ' Attribute: eNormAy
    Private m_eNormAy As New Byte4()
    ''' <summary>
    ''' Bezugspunkt Y
    ''' </summary>
    Public Property eNormAy() As Byte4
        Get
            Return Me.m_eNormAy
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            Else
                Me.m_eNormAy = value
            End If
        End Set
    End Property

    ' Attribute: eNormEx
    Private m_eNormEx As New Byte4()
    ''' <summary>
    ''' Endpunkt X
    ''' </summary>
    Public Property eNormEx() As Byte4
        Get
            Return Me.m_eNormEx
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            Else
                Me.m_eNormEx = value
            End If
        End Set
    End Property

    ' Attribute: eNormEy
    Private m_eNormEy As New Byte4()
    ''' <summary>
    ''' Endpunkt Y
    ''' </summary>
    Public Property eNormEy() As Byte4
        Get
            Return Me.m_eNormEy
        End Get
        Set(ByVal value As Byte4)
            If value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            Else
                Me.m_eNormEy = value
            End If
        End Set
    End Property

    ' Attribute: iAnzFalz
    Private m_iAnzFalz As New Byte2()
    ''' <summary>
    ''' Anzahl Mitnehmerfalze
    ''' </summary>
    Public Property iAnzFalz() As Byte2
        Get
            Return Me.m_iAnzFalz
        End Get
        Set(ByVal value As Byte2)
            If value Is Nothing Then
                Throw New System.ArgumentNullException("value")
            Else
                Me.m_iAnzFalz = value
            End If
        End Set
    End Property

    ' Methods: ITransformable
    Private Const s_Version As Integer = 1
    ''' <summary>
    ''' Serialize does not write this value into the byte array.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim aStream As New Telbetra.Framework.IO.ArchiveStream(transformation)

        Try
            ' Fields are read in the same order Serialize writes them. The backing fields are
            ' passed directly, so the null checks in the setters are bypassed here.
            Utility.Deserialize(aStream, Me.m_iAnzBlock)
            Utility.Deserialize(aStream, Me.m_sBockPfosten)
            Utility.Deserialize(aStream, Me.m_eNormAx)
            Utility.Deserialize(aStream, Me.m_eNormAy)
            Utility.Deserialize(aStream, Me.m_eNormEx)
            Utility.Deserialize(aStream, Me.m_eNormEy)
            Utility.Deserialize(aStream, Me.m_iAnzFalz)
        Finally
            ' Runs even when a read fails, so the stream is closed in every case while the
            ' exception still propagates.
            aStream.Flush()
            aStream.Close()
        End Try
    End Sub

    Public Function Clone() As UMNutFalzKopf Implements ISimpleCloneable(Of UMNutFalzKopf).Clone
        ' Each field is cloned rather than shared, so later changes to the copy's field objects do
        ' not reach this instance.
        Dim target As New UMNutFalzKopf()
        target.iAnzBlock = Me.iAnzBlock.Clone()
        target.sBockPfosten = Me.sBockPfosten.Clone()
        target.eNormAx = Me.eNormAx.Clone()
        target.eNormAy = Me.eNormAy.Clone()
        target.eNormEx = Me.eNormEx.Clone()
        target.eNormEy = Me.eNormEy.Clone()
        target.iAnzFalz = Me.iAnzFalz.Clone()

        Return target
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSize As Integer = 0
        ' Adds up the per-field sizes in serialization order. Serialize uses the result as the
        ' stream's size, so it must cover every field written there.
        iSize += Utility.SizeOf(Me.iAnzBlock)
        iSize += Utility.SizeOf(Me.sBockPfosten)
        iSize += Utility.SizeOf(Me.eNormAx)
        iSize += Utility.SizeOf(Me.eNormAy)
        iSize += Utility.SizeOf(Me.eNormEx)
        iSize += Utility.SizeOf(Me.eNormEy)
        iSize += Utility.SizeOf(Me.iAnzFalz)

        Return iSize
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim aStream As New Telbetra.Framework.IO.ArchiveStream(Me.SizeOf())
        Dim result() As Byte = Nothing

        Try
            ' The write order is the byte layout Deserialize expects: iAnzBlock, sBockPfosten,
            ' eNormAx, eNormAy, eNormEx, eNormEy, iAnzFalz.
            aStream.WriteBytes(Utility.Serialize(Me.iAnzBlock))
            aStream.WriteBytes(Utility.Serialize(Me.sBockPfosten))
            aStream.WriteBytes(Utility.Serialize(Me.eNormAx))
            aStream.WriteBytes(Utility.Serialize(Me.eNormAy))
            aStream.WriteBytes(Utility.Serialize(Me.eNormEx))
            aStream.WriteBytes(Utility.Serialize(Me.eNormEy))
            aStream.WriteBytes(Utility.Serialize(Me.iAnzFalz))
            ' result is assigned only after every field has been written. On an exception nothing
            ' is returned, and the error propagates once the Finally block has closed the stream.
            result = aStream.ToArray()
        Finally
            aStream.Flush()
            aStream.Close()
        End Try

        Return result
    End Function
End Class
End Namespace
