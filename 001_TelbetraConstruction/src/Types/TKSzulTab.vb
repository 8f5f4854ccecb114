' Holds five small values (two Int16, one Boolean and two Bytes), can duplicate itself, and
' converts to undo bytes and back. Serialize sizes an ArchiveStream with SizeOf, then writes
' iPtrWas, iPtrWo, bZulaessig, yWas and yWo in that order. Deserialize and the byte-array
' constructor read the same sequence back. SizeOf, Serialize and Deserialize must therefore keep
' one field list in one order, or the bytes no longer line up. All fields are value types, so
' Clone's copy shares no state with the source.
Option Explicit On
Option Strict On


Imports Telbetra.Framework.IO


Namespace Types

    Public NotInheritable Class TKSzulTab
        Implements ISimpleCloneable(Of TKSzulTab), ITransformable

        Private m_iPtrWas As Int16
        Private m_iPtrWo As Int16
        Private m_bZulaessig As Boolean
        Private m_yWas As Byte
        Private m_yWo As Byte

        ''' <summary>
        ''' Version returns this number. Nothing in the serialized bytes records it, so this
        ''' property is the only place where a change to the field order or field set shows.
        ''' </summary>
        Private Const s_Version As Int32 = 1


        Public Sub New()
        End Sub

        ''' <summary>
        ''' Rebuilds an instance from bytes made by Serialize, so the array must follow Serialize's
        ''' field order.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub


        Public Property iPtrWas() As Int16
            Get
                Return m_iPtrWas
            End Get
            Set(ByVal value As Int16)
                m_iPtrWas = value
            End Set
        End Property

        Public Property iPtrWo() As Int16
            Get
                Return m_iPtrWo
            End Get
            Set(ByVal value As Int16)
                m_iPtrWo = value
            End Set
        End Property

        Public Property bZulaessig() As Boolean
            Get
                Return m_bZulaessig
            End Get
            Set(ByVal value As Boolean)
                m_bZulaessig = value
            End Set
        End Property

        Public Property yWas() As Byte
            Get
                Return m_yWas
            End Get
            Set(ByVal value As Byte)
                m_yWas = value
            End Set
        End Property

        Public Property yWo() As Byte
            Get
                Return m_yWo
            End Get
            Set(ByVal value As Byte)
                m_yWo = value
            End Set
        End Property


        ''' <summary>
        ''' Ermittelt die aktuelle Versionskennung der Transformation.
        ''' </summary>
        Public ReadOnly Property Version() As Int32 Implements ITransformable.Version
            Get
                Return (s_Version)
            End Get
        End Property


        ''' <summary>
        ''' Wandelt die Undo-Daten zurück in Eigenschaften.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim arch As New ArchiveStream(transformation)

            ' The reads go through the properties in the order Serialize writes them. The Finally
            ' block closes the stream even when a read throws, and the exception still reaches the
            ' caller.
            Try
                Utility.Deserialize(Of Int16)(arch, iPtrWas)
                Utility.Deserialize(Of Int16)(arch, iPtrWo)
                Utility.Deserialize(arch, bZulaessig)
                Utility.Deserialize(Of Byte)(arch, yWas)
                Utility.Deserialize(Of Byte)(arch, yWo)
            Finally
                arch.Flush()
                arch.Close()
            End Try
        End Sub


        ''' <summary>
        ''' Erstellt eine Duplikat des aktuellen Objekts.
        ''' </summary>
        Public Function Clone() As TKSzulTab Implements ISimpleCloneable(Of TKSzulTab).Clone
            Return (New TKSzulTab With {.iPtrWas = iPtrWas, .iPtrWo = iPtrWo, .bZulaessig = bZulaessig, .yWas = yWas, .yWo = yWo})
        End Function


        ''' <summary>
        ''' Ermittelt die Größe der Object-Transformation in Bytes.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' Must add up the same five fields that Serialize writes, because the result sizes the
            ' stream Serialize writes into.
            Return ((Utility.SizeOf(Of Int16)(iPtrWas) + Utility.SizeOf(Of Int16)(iPtrWo) + Utility.SizeOf(Of Boolean)(bZulaessig) + Utility.SizeOf(Of Byte)(yWas) + Utility.SizeOf(Of Byte)(yWo)))
        End Function


        ''' <summary>
        ''' Wandelt die Eigenschaften in Undo-Daten um.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the size SizeOf reports for the fields written below.
            Dim arch As New ArchiveStream(Me.SizeOf())
            Dim returnValue As Byte() = Nothing

            Try
                With arch
                    .WriteBytes(Utility.Serialize(Of Int16)(iPtrWas))
                    .WriteBytes(Utility.Serialize(Of Int16)(iPtrWo))
                    .WriteBytes(Utility.Serialize(bZulaessig))
                    .WriteBytes(Utility.Serialize(Of Byte)(yWas))
                    .WriteBytes(Utility.Serialize(Of Byte)(yWo))

                    ' The bytes are taken here, before the Finally block closes the stream.
                    returnValue = .ToArray()
                End With 'arch
            Finally
                arch.Flush()
                arch.Close()
            End Try

            Return (returnValue)
        End Function


    End Class

End Namespace
