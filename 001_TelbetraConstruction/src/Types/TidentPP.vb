' Holds two Short values, pnr1 and pnr2, copies them with Clone, and turns them into and out of a
' byte record through ITransformable. Serialize writes pnr1 then pnr2 into an ArchiveStream sized
' by SizeOf, and Deserialize reads them in the same order. Swapping the two in only one method
' would exchange their values on a round trip.
Option Strict On
Option Explicit On
Option Infer Off 

Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TidentPP
        Implements ISimpleCloneable(Of TidentPP)
        Implements ITransformable

        Private Const s_Version As Integer = 1

#Region "Memberdeklarationen"

        Private m_pnr1 As Short
        Private m_pnr2 As Short

#End Region

#Region "Methoden"

        Public Sub New()
            ' nothing to do
        End Sub

        ''' <summary>
        ''' Restores both values from a record that Serialize produced.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "Eigenschaften"

        Public Property pnr1() As Short
            Get
                Return m_pnr1
            End Get
            Set(ByVal Value As Short)
                m_pnr1 = Value
            End Set
        End Property

        Public Property pnr2() As Short
            Get
                Return m_pnr2
            End Get
            Set(ByVal Value As Short)
                m_pnr2 = Value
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
                ' pnr1|Int2| 1.Profil-Nr. 
                ' pnr2|Int2| 2.Profil-Nr. 
                Utility.Deserialize(stream, pnr1) ' pnr1|Int2| 1.Profil-Nr. 
                ' Reading order must mirror Serialize; the values reach pnr1 and pnr2 through VB's
                ' write-back of ByRef property arguments.
                Utility.Deserialize(stream, pnr2) ' pnr2|Int2| 2.Profil-Nr. 
            Finally
                ' Finally closes the stream even when a read throws; the exception still reaches
                ' the caller.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(pnr1)) ' pnr1|Int2| 1.Profil-Nr. 
                stream.WriteBytes(Utility.Serialize(pnr2)) ' pnr2|Int2| 2.Profil-Nr. 

                ' result is taken from the stream before Finally closes it; if a write throws, the
                ' exception leaves the method and the Nothing start value is never returned.
                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function

#End Region

#Region "ISimpleCloneable(Of TidentPP) Member"

        Public Function Clone() As TidentPP Implements ISimpleCloneable(Of TidentPP).Clone
            Dim copy As New TidentPP
            copy.pnr1 = Me.pnr1
            copy.pnr2 = Me.pnr2

            Return copy
        End Function

#End Region

#Region "ITransformable Member"

        Overloads Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            ' With a Short counted as 2 bytes, as the Int2 notes state, the record is 2 + 2 = 4
            ' bytes.
            size += Utility.SizeOf(Of Short)(Me.pnr1) ' pnr1|Int2| 1.Profil-Nr. 
            size += Utility.SizeOf(Of Short)(Me.pnr2) ' pnr2|Int2| 2.Profil-Nr. 
            Return size
        End Function

#End Region

    End Class

End Namespace
