' Holds two Short values, bldnr and pnr, converts them to and from a byte record through
' ITransformable, and copies them with Clone. Serialize writes bldnr then pnr into an
' ArchiveStream sized by SizeOf, and Deserialize reads them back in that same order. The three
' methods must therefore list the fields identically.
Option Strict On
Option Explicit On
Option Infer Off 

Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TidentBP
        Implements ISimpleCloneable(Of TidentBP)
        Implements ITransformable

        ''' <summary>
        ''' Reported through Version only; the byte record holds just the two values, with no
        ''' version entry.
        ''' </summary>
        Private Const s_Version As Integer = 1


#Region "Memberdeklarationen"

        Private m_bldnr As Short
        Private m_pnr As Short

#End Region

#Region "Methoden"

        Public Sub New()
            ' nothing to do
        End Sub

        ''' <summary>
        ''' Fills the new instance straight from a byte record produced by Serialize.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "Eigenschaften"

        Public Property bldnr() As Short
            Get
                Return m_bldnr
            End Get
            Set(ByVal Value As Short)
                m_bldnr = Value
            End Set
        End Property

        Public Property pnr() As Short
            Get
                Return m_pnr
            End Get
            Set(ByVal Value As Short)
                m_pnr = Value
            End Set
        End Property

#End Region

#Region "ITransformable Member"

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Each property is passed directly; VB writes a ByRef argument back through the property
        ''' setter once the call returns, which is how the read value lands in m_bldnr and m_pnr.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' Name Daten
                ' bldnr|Int2| Nr. Element baldigen Bloeckenbildung 
                ' pnr|Int2| Profilnr des neuen Profils 
                Utility.Deserialize(stream, bldnr) ' bldnr|Int2| Nr. Element baldigen Bloeckenbildung 
                Utility.Deserialize(stream, pnr) ' pnr|Int2| Profilnr des neuen Profils 
            Finally
                ' Flush and Close sit in Finally, so the stream is released even when a read
                ' throws; the exception itself still propagates.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is sized from SizeOf, so a field added to Serialize must also be added to
            ' SizeOf.
            Dim stream As New ArchiveStream(SizeOf)
            Dim result() As Byte = Nothing
            Try
                stream.WriteBytes(Utility.Serialize(bldnr)) ' bldnr|Int2| Nr. Element baldigen Bloeckenbildung 
                stream.WriteBytes(Utility.Serialize(pnr)) ' pnr|Int2| Profilnr des neuen Profils 

                result = stream.ToArray
            Finally
                stream.Flush()
                stream.Close()
            End Try
            Return result
        End Function

#End Region

#Region "ISimpleCloneable(Of TidentBP) Member"

        Public Function Clone() As TidentBP Implements ISimpleCloneable(Of TidentBP).Clone
            Dim copy As New TidentBP
            copy.bldnr = Me.bldnr
            copy.pnr = Me.pnr

            Return copy
        End Function

#End Region

#Region "ITransformable Member"

        Overloads Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            ' If Utility.SizeOf(Of Short) reports 2 bytes, as the Int2 notes state, the record is
            ' 2 + 2 = 4 bytes.
            size += Utility.SizeOf(Of Short)(Me.bldnr) ' bldnr|Int2| Nr. Element baldigen Bloeckenbildung 
            size += Utility.SizeOf(Of Short)(Me.pnr) ' pnr|Int2| Profilnr des neuen Profils 
            Return size
        End Function

#End Region

    End Class

End Namespace
