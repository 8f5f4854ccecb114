' Holds a Modelltyp object together with two Short values and one Single, and converts that record
' to and from bytes through ITransformable. Deserialize, SizeOf and Serialize visit tModellTyp
' first and then the three scalars in the same order, which fixes the byte layout. Clone copies
' the scalars and clones tModellTyp.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class Infostandard
        Inherits System.Object
        Implements ISimpleCloneable(Of Infostandard), ITransformable

        ''' <summary>
        ''' Created eagerly and guarded by the setter's null check, so tModellTyp is never Nothing
        ''' when it is serialized, sized or cloned.
        ''' </summary>
        Private m_tModellTyp As New Modelltyp
        Private m_iAnzfeldWiener As Short
        Private m_eVerglasungkosten As Single
        Private m_iFehler As Short

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The field initializer has already created a Modelltyp before Deserialize runs, so that
        ''' instance is the one handed to the stream reader.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Me.Deserialize(transformation)
        End Sub


        Public Property tModellTyp() As Modelltyp
            Get
                Return m_tModellTyp
            End Get
            Set(ByVal Value As Modelltyp)
                If Value Is Nothing Then Throw New ArgumentNullException("value")
                m_tModellTyp = Value
            End Set
        End Property
        Public Property iAnzfeldWiener() As Short
            Get
                Return m_iAnzfeldWiener
            End Get
            Set(ByVal value As Short)
                m_iAnzfeldWiener = value
            End Set
        End Property
        Public Property eVerglasungkosten() As Single
            Get
                Return m_eVerglasungkosten
            End Get
            Set(ByVal value As Single)
                m_eVerglasungkosten = value
            End Set
        End Property
        Public Property iFehler() As Short
            Get
                Return m_iFehler
            End Get
            Set(ByVal value As Short)
                m_iFehler = value
            End Set
        End Property

        Private Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim Stream As New ArchiveStream(transformation)
            Try
                ' The nested object comes first in the stream. The cast passes an expression
                ' rather than the property, so a value written back to the argument cannot replace
                ' m_tModellTyp.
                Utility.Deserialize(Stream, CType(tModellTyp, ITransformable))
                Utility.Deserialize(Stream, iAnzfeldWiener)
                Utility.Deserialize(Stream, eVerglasungkosten)
                Utility.Deserialize(Stream, iFehler)
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
        End Sub
        Public Function Clone() As Infostandard Implements ISimpleCloneable(Of Infostandard).Clone
            Dim copy As New Infostandard
            ' Cloning tModellTyp keeps the copy independent; sharing the reference would let edits
            ' through one record show up in the other.
            copy.tModellTyp = Me.tModellTyp.Clone
            copy.iAnzfeldWiener = Me.iAnzfeldWiener
            copy.eVerglasungkosten = Me.eVerglasungkosten
            copy.iFehler = Me.iFehler
            Return copy
        End Function
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim length As Integer = 0
            length += Utility.SizeOf(CType(tModellTyp, ITransformable))
            length += Utility.SizeOf(iAnzfeldWiener)
            length += Utility.SizeOf(eVerglasungkosten)
            length += Utility.SizeOf(iFehler)
            Return length
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Writes the same four fields in the same order Deserialize reads them. The stream
            ' starts from the SizeOf total and is closed in Finally even if a write fails.
            Dim Stream As New ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                Stream.WriteBytes(Utility.Serialize(CType(tModellTyp, ITransformable)))
                Stream.WriteBytes(Utility.Serialize(iAnzfeldWiener))
                Stream.WriteBytes(Utility.Serialize(eVerglasungkosten))
                Stream.WriteBytes(Utility.Serialize(iFehler))
                result = Stream.ToArray
            Finally
                Stream.Flush()
                Stream.Close()
            End Try
            Return result
        End Function


    End Class

End Namespace
