' Carries the arc start input as a binary record: block number, corner point, radius, rise, a
' three-point circle definition, arc start and end, and a lock flag. The byte constructor passes
' the array to Deserialize. SizeOf, Serialize and Deserialize walk the fields in the same order,
' and that order defines the record layout. Equality is based on values: the = and <> operators
' route into Equals, which compares all fields and checks the k3p collection entry by entry.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.IO
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

''' <summary>
''' Stellt Datentyp zur Verfügung, damit Bögen-Starteingabe in die Commonblock durchgereicht werden können.
''' </summary>
Public NotInheritable Class bogeneingabe
    Implements ITransformable, ISimpleCloneable(Of bogeneingabe), IEquatable(Of bogeneingabe)

#Region "Members"
    Private m_bldrnr As Short
    Private m_eax As Short
    Private m_eay As Short
    Private m_radius As New Byte5
    Private m_stich As New FixedString(5)
    ''' <summary>
    ''' Constructed with the arguments 2 and 5. Equals walks this collection by index, so its entry
    ''' count decides how many entries are compared.
    ''' </summary>
    Private m_k3p As New FixedStringCollection(2, 5)
    Private m_bax As Short
    Private m_bay As Short
    Private m_bex As Short
    Private m_bey As Short
    Private m_sSperre As Char
#End Region ' Members

#Region "Construction/Destruction"
    Public Sub New()
    End Sub

    Public Sub New(transformation() As Byte)
        Deserialize(transformation)
    End Sub
#End Region ' Construction/Destruction

#Region "Operators"
    ''' <summary>
    ''' Handles Nothing on either side without calling a method on a null reference. Two Nothing
    ''' values give True, and Nothing against an instance gives False. Otherwise the result comes
    ''' from left.Equals(right).
    ''' </summary>
    Public Shared Operator =(left As bogeneingabe, right As bogeneingabe) As Boolean
        Dim isEqual As Boolean = Object.ReferenceEquals(right, Nothing)
        If Not System.Object.ReferenceEquals(left, Nothing) Then
            isEqual = left.Equals(right)
        End If
        Return isEqual
    End Operator

    Public Shared Operator <>(left As bogeneingabe, right As bogeneingabe) As Boolean
        ' Mirrors the = operator. The result starts as True only when right is an instance, so
        ' Nothing <> Nothing gives False and Nothing <> instance gives True. With an instance on
        ' the left, the result is the negated Equals.
        Dim isNotEqual As Boolean = Not Object.ReferenceEquals(right, Nothing)
        If Not Object.ReferenceEquals(left, Nothing) Then
            isNotEqual = Not (left.Equals(right))
        End If
        Return isNotEqual
    End Operator
#End Region ' Operators

#Region "Properties"
    ''' <summary>
    ''' Blockstammdaten Nummer.
    ''' </summary>
    Public Property bldrnr() As Short
        Get
            Return m_bldrnr
        End Get
        Set(value As Short)
            m_bldrnr = value
        End Set
    End Property

    ''' <summary>
    ''' Eck- bzw. Anfangspunkt des Außenbogens (X).
    ''' </summary>
    Public Property eax() As Short
        Get
            Return m_eax
        End Get
        Set(value As Short)
            m_eax = value
        End Set
    End Property

    ''' <summary>
    ''' Eck- bzw. Anfangspunkt des Außenbogens (Y).
    ''' </summary>
    Public Property eay() As Short
        Get
            Return m_eay
        End Get
        Set(value As Short)
            m_eay = value
        End Set
    End Property
    ''' <summary>
    ''' Bogenradius (F8,3)
    ''' </summary>
    Public Property radius() As Byte5
        Get
            Return m_radius
        End Get
        Set(value As Byte5)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Keeps the caller's Byte5 object itself, unlike stich, which is rebuilt at width 5.
            m_radius = value
        End Set
    End Property

    ''' <summary>
    ''' Stichmaß.
    ''' </summary>
    Public Property stich() As FixedString
        Get
            Return m_stich
        End Get
        Set(value As FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Rebuilt at the field's length of 5 instead of storing the caller's FixedString.
            m_stich = New FixedString(m_stich.Length, value)
        End Set
    End Property

    ''' <summary>
    ''' 3-Punkt-Kreisdefinition.
    ''' </summary>
    Public Property k3p() As FixedStringCollection
        Get
            Return m_k3p
        End Get
        Set(value As FixedStringCollection)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The collection is stored as given, so its entry count replaces the one set at
            ' declaration, and Equals then compares as many entries as this collection holds.
            m_k3p = value
        End Set
    End Property

    ''' <summary>
    ''' Bogenanfang x.
    ''' </summary>
    Public Property bax() As Short
        Get
            Return m_bax
        End Get
        Set(value As Short)
            m_bax = value
        End Set
    End Property

    ''' <summary>
    ''' Bogenanfang y.
    ''' </summary>
    Public Property bay() As Short
        Get
            Return m_bay
        End Get
        Set(value As Short)
            m_bay = value
        End Set
    End Property

    ''' <summary>
    ''' Bogenende x.
    ''' </summary>
    Public Property bex() As Short
        Get
            Return m_bex
        End Get
        Set(value As Short)
            m_bex = value
        End Set
    End Property

    ''' <summary>
    ''' Bogenende y.
    ''' </summary>
    Public Property bey() As Short
        Get
            Return m_bey
        End Get
        Set(value As Short)
            m_bey = value
        End Set
    End Property

    'SPERRE GESETZT ? J / N
    Public Property sSperre() As Char
        Get
            Return m_sSperre
        End Get
        Set(value As Char)
            m_sSperre = value
        End Set
    End Property

    Private Const s_Version As Integer = 1
    ''' <summary>
    ''' Gibt die Versionsnummer des Datentyps zurück.
    ''' </summary>
    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property
#End Region ' Properties

#Region "Methods"
    ''' <summary>
    ''' Reads in the same order Serialize writes, from bldrnr to the Char sSperre. The Finally block
    ''' closes the stream even when the array is too short and a read throws.
    ''' </summary>
    Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
        Dim ar As New ArchiveStream(transformation)
        Try
            Utility.Deserialize(ar, bldrnr)
            Utility.Deserialize(ar, eax)
            Utility.Deserialize(ar, eay)
            Utility.Deserialize(ar, radius)
            Utility.Deserialize(ar, stich)
            Utility.Deserialize(ar, k3p)
            Utility.Deserialize(ar, bax)
            Utility.Deserialize(ar, bay)
            Utility.Deserialize(ar, bex)
            Utility.Deserialize(ar, bey)
            Utility.Deserialize(ar, sSperre)

        Finally
            ar.Flush()
            ar.Close()
        End Try
    End Sub
#End Region ' Methods

#Region "ISimpleCloneable(Of bogeneingabe)"
    ''' <summary>
    ''' Builds the copy through the setters. radius, stich and k3p go through their own Clone
    ''' methods, and the Short and Char fields are copied by value.
    ''' </summary>
    Public Function Clone() As bogeneingabe Implements ISimpleCloneable(Of bogeneingabe).Clone
        Return New bogeneingabe With {.bldrnr = Me.bldrnr,
            .eax = Me.eax,
            .eay = Me.eay,
            .radius = Me.radius.Clone(),
            .stich = Me.stich.Clone(),
            .k3p = Me.k3p.Clone(),
            .bax = Me.bax,
            .bay = Me.bay,
            .bex = Me.bex,
            .bey = Me.bey,
            .sSperre = Me.sSperre
        }
    End Function
#End Region ' ISimpleCloneable(Of bogeneingabe)

#Region "ITransformable Members"
    ''' <summary>
    ''' Sums the per-field sizes in layout order, including the Byte5, the FixedString and the
    ''' collection, whose sizes come from Utility.SizeOf.
    ''' </summary>
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim iSizeof As Integer = 0

        iSizeof += Utility.SizeOf(bldrnr)
        iSizeof += Utility.SizeOf(eax)
        iSizeof += Utility.SizeOf(eay)
        iSizeof += Utility.SizeOf(radius)
        iSizeof += Utility.SizeOf(stich)
        iSizeof += Utility.SizeOf(k3p)
        iSizeof += Utility.SizeOf(bax)
        iSizeof += Utility.SizeOf(bay)
        iSizeof += Utility.SizeOf(bex)
        iSizeof += Utility.SizeOf(bey)
        iSizeof += Utility.SizeOf(sSperre)
        Return iSizeof
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is created from the SizeOf total, and the fields are written in the order
        ' Deserialize reads them.
        Dim ar As New ArchiveStream(SizeOf())
        Dim result As Byte() = Nothing

        Try
            ar.WriteBytes(Utility.Serialize(bldrnr))
            ar.WriteBytes(Utility.Serialize(eax))
            ar.WriteBytes(Utility.Serialize(eay))
            ar.WriteBytes(Utility.Serialize(radius))
            ar.WriteBytes(Utility.Serialize(stich))
            ar.WriteBytes(Utility.Serialize(k3p))
            ar.WriteBytes(Utility.Serialize(bax))
            ar.WriteBytes(Utility.Serialize(bay))
            ar.WriteBytes(Utility.Serialize(bex))
            ar.WriteBytes(Utility.Serialize(bey))
            ar.WriteBytes(Utility.Serialize(sSperre))

            ' Taken before the Finally block closes the stream.
            result = ar.ToArray()
        Finally
            ar.Flush()
            ar.Close()
        End Try

        Return result
    End Function
#End Region ' ITransformable Members

#Region "IEquatable(Of bogeneingabe) Members"
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim isEqual As Boolean = False
        ' Only an object of exactly this type is passed on to the typed Equals; Nothing or any
        ' other type gives False.
        If Not System.Object.ReferenceEquals(obj, Nothing) AndAlso Me.GetType().Equals(obj.GetType()) Then
            isEqual = Me.Equals(DirectCast(obj, bogeneingabe))
        End If
        Return isEqual
    End Function

    Public Overloads Function Equals(other As bogeneingabe) As Boolean Implements IEquatable(Of bogeneingabe).Equals
        Dim isEqual As Boolean = False
        If Not System.Object.ReferenceEquals(other, Nothing) Then
            ' Comparing an instance with itself returns True without looking at any field.
            If Object.ReferenceEquals(other, Me) Then
                isEqual = True
            Else
                ' And evaluates every comparison rather than stopping at the first mismatch.
                ' radius is compared with Equals, and stich with the FixedString = operator.
                If other.bldrnr = bldrnr _
                    And other.eax = eax _
                    And other.eay = eay _
                    And other.radius.Equals(radius) _
                    And other.stich = stich _
                    And other.bax = bax _
                    And other.bay = bay _
                    And other.bex = bex _
                    And other.bey = bey _
                    And other.sSperre = sSperre Then

                    isEqual = True

                    ' Reached only when all other fields match. The loop runs over this object's
                    ' k3p entries and reads other.k3p at the same indices. If entry 0 matches and
                    ' entry 1 differs, the loop stops at index 1 and the result is False.
                    For i As Integer = 0 To (k3p.Count - 1)
                        If k3p(i) <> other.k3p(i) Then
                            isEqual = False
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        Return isEqual
    End Function
#End Region

End Class

End Namespace
