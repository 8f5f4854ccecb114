' Holds a Short pnr followed by two groups of Short, Char and Short (enr, typ, snr), converts them
' to and from a byte record through ITransformable, and copies them in Clone. Serialize writes the
' seven values in declaration order into an ArchiveStream sized by SizeOf, and Deserialize reads
' them back in exactly that order. The record carries no field names, so swapping two lines in
' only one of the methods shifts every later field. Version reports the constant layout number 1.
Option Strict On
Option Explicit On
Option Infer Off 

Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TidentPE
        Implements ISimpleCloneable(Of TidentPE)
        Implements ITransformable

        ''' <summary>
        ''' Returned by Version; the serialized bytes hold only the seven values, with no version
        ''' entry.
        ''' </summary>
        Private Const s_Version As Integer = 1

#Region "Memberdeklarationen"

        Private m_pnr As Short
        Private m_enr1 As Short
        ''' <summary>
        ''' typ1 and typ2 are Char and go through the Char forms of the Utility calls, so their
        ''' width is taken from Utility.SizeOf(Of Char) rather than assumed equal to a Short's.
        ''' </summary>
        Private m_typ1 As Char
        Private m_snr1 As Short
        Private m_enr2 As Short
        Private m_typ2 As Char
        Private m_snr2 As Short

#End Region

#Region "Methoden"

        Public Sub New()
            ' nothing to do
        End Sub

        ''' <summary>
        ''' Builds the instance directly from bytes that Serialize produced; the default constructor
        ''' instead leaves the Short fields at 0 and typ1 and typ2 at Chr(0).
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "Eigenschaften"

        Public Property pnr() As Short
            Get
                Return m_pnr
            End Get
            Set(ByVal Value As Short)
                m_pnr = Value
            End Set
        End Property

        Public Property enr1() As Short
            Get
                Return m_enr1
            End Get
            Set(ByVal Value As Short)
                m_enr1 = Value
            End Set
        End Property

        Public Property typ1() As Char
            Get
                Return m_typ1
            End Get
            Set(ByVal Value As Char)
                m_typ1 = Value
            End Set
        End Property

        Public Property snr1() As Short
            Get
                Return m_snr1
            End Get
            Set(ByVal Value As Short)
                m_snr1 = Value
            End Set
        End Property

        Public Property enr2() As Short
            Get
                Return m_enr2
            End Get
            Set(ByVal Value As Short)
                m_enr2 = Value
            End Set
        End Property

        Public Property typ2() As Char
            Get
                Return m_typ2
            End Get
            Set(ByVal Value As Char)
                m_typ2 = Value
            End Set
        End Property

        Public Property snr2() As Short
            Get
                Return m_snr2
            End Get
            Set(ByVal Value As Short)
                m_snr2 = Value
            End Set
        End Property

#End Region

#Region "ITransformable Member"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' Name Daten
                ' pnr|Int2| ProfilNr 
                ' enr1|Int2| 1. Profilidenummer 
                ' typ1|Char| der 1. Ident 
                ' snr1|Int2| die 1. ProfilSeiten-Nummer 
                ' enr2|Int2| 2. Profilidenummer 
                ' typ2|Char| der 2. Ident 
                ' snr2|Int2| die 2. ProfilSeiten-Nummer 
                Utility.Deserialize(stream, pnr) ' pnr|Int2| ProfilNr 
                ' Reads pnr, then enr, typ and snr for group 1 and then group 2; the properties
                ' receive the values through VB's write-back of ByRef property arguments.
                Utility.Deserialize(stream, enr1) ' enr1|Int2| 1. Profilidenummer 
                Utility.Deserialize(stream, typ1) ' typ1|Char| der 1. Ident 
                Utility.Deserialize(stream, snr1) ' snr1|Int2| die 1. ProfilSeiten-Nummer 
                Utility.Deserialize(stream, enr2) ' enr2|Int2| 2. Profilidenummer 
                Utility.Deserialize(stream, typ2) ' typ2|Char| der 2. Ident 
                Utility.Deserialize(stream, snr2) ' snr2|Int2| die 2. ProfilSeiten-Nummer 
            Finally
                ' Closing in Finally releases the stream whether or not a read throws.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf is evaluated before writing, so it must cover every value written below or
            ' the stream's initial size will not match the record.
            Dim stream As New ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(pnr)) ' pnr|Int2| ProfilNr 
                stream.WriteBytes(Utility.Serialize(enr1)) ' enr1|Int2| 1. Profilidenummer 
                stream.WriteBytes(Utility.Serialize(typ1)) ' typ1|Char| der 1. Ident 
                stream.WriteBytes(Utility.Serialize(snr1)) ' snr1|Int2| die 1. ProfilSeiten-Nummer 
                stream.WriteBytes(Utility.Serialize(enr2)) ' enr2|Int2| 2. Profilidenummer 
                stream.WriteBytes(Utility.Serialize(typ2)) ' typ2|Char| der 2. Ident 
                stream.WriteBytes(Utility.Serialize(snr2)) ' snr2|Int2| die 2. ProfilSeiten-Nummer 

                ' ToArray runs inside Try, so the result is taken before the stream is closed in
                ' Finally.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function

#End Region

#Region "ISimpleCloneable(Of TidentPE) Member"

        ''' <summary>
        ''' All members are value types, so plain assignment gives an independent copy.
        ''' </summary>
        Public Function Clone() As TidentPE Implements ISimpleCloneable(Of TidentPE).Clone
            Dim copy As New TidentPE
            copy.pnr = Me.pnr
            copy.enr1 = Me.enr1
            copy.typ1 = Me.typ1
            copy.snr1 = Me.snr1
            copy.enr2 = Me.enr2
            copy.typ2 = Me.typ2
            copy.snr2 = Me.snr2

            Return copy
        End Function

#End Region

#Region "ITransformable Member"

        ''' <summary>
        ''' Sums the widths in the same order as Serialize; with a Short counted as 2 bytes per the
        ''' Int2 notes, the five Short fields account for 10 bytes, plus whatever Utility.SizeOf(Of
        ''' Char) returns for typ1 and typ2.
        ''' </summary>
        Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size += Utility.SizeOf(Of Short)(Me.pnr) ' pnr|Int2| ProfilNr 
            size += Utility.SizeOf(Of Short)(Me.enr1) ' enr1|Int2| 1. Profilidenummer 
            size += Utility.SizeOf(Of Char)(Me.typ1) ' typ1|Char| der 1. Ident 
            size += Utility.SizeOf(Of Short)(Me.snr1) ' snr1|Int2| die 1. ProfilSeiten-Nummer 
            size += Utility.SizeOf(Of Short)(Me.enr2) ' enr2|Int2| 2. Profilidenummer 
            size += Utility.SizeOf(Of Char)(Me.typ2) ' typ2|Char| der 2. Ident 
            size += Utility.SizeOf(Of Short)(Me.snr2) ' snr2|Int2| die 2. ProfilSeiten-Nummer 
            Return size
        End Function

#End Region

    End Class

End Namespace
