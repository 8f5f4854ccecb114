' Defines two classes with overlapping Short and Integer properties. ServiceVerwaltung converts
' five of them (iAnzPara, iFiller, lStartPara, lStartData, lLgData) to and from bytes with
' ArchiveStream and Utility, using the same order in SizeOf, Serialize and Deserialize, and can
' clone itself. ServiceVerwaltungF1 has iAnzFlg and lStartFlg where the first class has iFiller,
' and offers only Clone, with no byte conversion. In both classes lKkoStringList lives in memory
' only and is not part of any byte layout.
Option Strict On
Option Explicit On

Imports System.IO
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class ServiceVerwaltung
        Inherits Object
        Implements ITransformable
        Implements ISimpleCloneable(Of ServiceVerwaltung)

        Private Const s_Version As Integer = 1

        Public Sub New()

            MyBase.New()
        End Sub

        ''' <summary>
        ''' Reads the five numeric fields from bytes in the layout that Serialize writes.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())

            MyBase.New()
            Me.Deserialize(transformation)
        End Sub

        Private m_iAnzPara As Short
        Public Property iAnzPara As Short
            Get
                Return m_iAnzPara
            End Get
            Set(value As Short)
                m_iAnzPara = value
            End Set
        End Property

        Private m_iFiller As Short
        ''' <summary>
        ''' iFiller is written and read like the other fields, so it keeps its place in the byte
        ''' layout between iAnzPara and lStartPara.
        ''' </summary>
        Public Property iFiller As Short
            Get
                Return m_iFiller
            End Get
            Set(value As Short)
                m_iFiller = value
            End Set
        End Property

        Private m_lStartPara As Integer
        Public Property lStartPara As Integer
            Get
                Return m_lStartPara
            End Get
            Set(value As Integer)
                m_lStartPara = value
            End Set
        End Property

        Private m_lStartData As Integer
        Public Property lStartData As Integer
            Get
                Return m_lStartData
            End Get
            Set(value As Integer)
                m_lStartData = value
            End Set
        End Property


        Private m_lLgData As Integer
        Public Property lLgData As Integer
            Get
                Return m_lLgData
            End Get
            Set(value As Integer)
                m_lLgData = value
            End Set
        End Property


        ''' <summary>
        ''' Starts as Nothing, and the setter keeps the caller's array reference unchanged. No null
        ''' or length check applies here, unlike the fixed arrays in the other record classes.
        ''' </summary>
        Private m_lKkoStringList() As String = Nothing
        Public Property lKkoStringList As String()
            Get
                Return Me.m_lKkoStringList
            End Get
            Set(value As String())

                Me.m_lKkoStringList = value
            End Set
        End Property


#Region " ITransformable Members "

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads two Shorts, then three Integers. A byte array produced by Serialize has exactly
        ''' this order.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize

            Dim source As New ArchiveStream(transformation)
            Try
                source.Deserialize(Me.iAnzPara)
                source.Deserialize(Me.iFiller)
                source.Deserialize(Me.lStartPara)
                source.Deserialize(Me.lStartData)
                source.Deserialize(Me.lLgData)
            Finally
                ' The stream is flushed and closed even if a read throws.
                source.Flush()
                source.Close()
            End Try
        End Sub

#End Region 'ITransformable Members

#Region " ISimpleCloneable(Of ServiceVerwaltung) "

        Public Function Clone() As ServiceVerwaltung Implements ISimpleCloneable(Of ServiceVerwaltung).Clone

            ' Copies the five numeric fields. All of them are value types, so the copy does not
            ' depend on this instance.
            Clone = New ServiceVerwaltung
            Clone.iAnzPara = Me.iAnzPara
            Clone.iFiller = Me.iFiller
            Clone.lStartPara = Me.lStartPara
            Clone.lStartData = Me.lStartData
            Clone.lLgData = Me.lLgData
        End Function

#End Region 'ISimpleCloneable(Of ServiceVerwaltung)

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf

            ' Two Short and three Integer fields, the same five that Serialize writes;
            ' lKkoStringList is not counted.
            Return 0 + Utility.SizeOf(Of Short)(Me.iAnzPara) + _
                        Utility.SizeOf(Of Short)(Me.iFiller) + _
                        Utility.SizeOf(Of Integer)(Me.lStartPara) + _
                        Utility.SizeOf(Of Integer)(Me.lStartData) + _
                        Utility.SizeOf(Of Integer)(Me.lLgData)

        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' The buffer is sized by SizeOf. The result stays Nothing until the fifth value has
            ' been written.
            Dim destination As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.iAnzPara))
                destination.WriteBytes(Utility.Serialize(Of Short)(Me.iFiller))
                destination.WriteBytes(Utility.Serialize(Of Integer)(Me.lStartPara))
                destination.WriteBytes(Utility.Serialize(Of Integer)(Me.lStartData))
                destination.WriteBytes(Utility.Serialize(Of Integer)(Me.lLgData))

                Serialize = destination.ToArray
            Finally
                ' Runs on success and on failure, so the stream is closed even when a write fails.
                destination.Flush()
                destination.Close()
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Carries iAnzPara, lStartPara, lStartData and lLgData like ServiceVerwaltung, with iAnzFlg
    ''' and lStartFlg in place of iFiller. It implements only ISimpleCloneable, so it has no
    ''' Version, SizeOf or byte conversion.
    ''' </summary>
    Public NotInheritable Class ServiceVerwaltungF1
        Implements ISimpleCloneable(Of ServiceVerwaltungF1)

        Public Sub New()
            MyBase.New()
        End Sub

        Private m_iAnzPara As Short
        Public Property iAnzPara As Short
            Get
                Return m_iAnzPara
            End Get
            Set(value As Short)
                m_iAnzPara = value
            End Set
        End Property

        Private m_iAnzFlg As Short
        Public Property iAnzFlg As Short
            Get
                Return m_iAnzFlg
            End Get
            Set(value As Short)
                m_iAnzFlg = value
            End Set
        End Property


        Private m_lStartPara As Integer
        Public Property lStartPara As Integer
            Get
                Return m_lStartPara
            End Get
            Set(value As Integer)
                m_lStartPara = value
            End Set
        End Property


        Private m_lStartFlg As Integer
        Public Property lStartFlg As Integer
            Get
                Return m_lStartFlg
            End Get
            Set(value As Integer)
                m_lStartFlg = value
            End Set
        End Property


        Private m_lStartData As Integer
        Public Property lStartData As Integer
            Get
                Return m_lStartData
            End Get
            Set(value As Integer)
                m_lStartData = value
            End Set
        End Property


        Private m_lLgData As Integer
        Public Property lLgData As Integer
            Get
                Return m_lLgData
            End Get
            Set(value As Integer)
                m_lLgData = value
            End Set
        End Property

        Private m_lKkoStringList() As String = Nothing
        Public Property lKkoStringList As String()
            Get
                Return Me.m_lKkoStringList
            End Get
            Set(value As String())

                Me.m_lKkoStringList = value
            End Set
        End Property


#Region " ISimpleCloneable(Of ServiceVerwaltungF1) "

        Public Function Clone() As ServiceVerwaltungF1 Implements ISimpleCloneable(Of ServiceVerwaltungF1).Clone

            ' Copies the six numeric properties by value into the new instance.
            Clone = New ServiceVerwaltungF1
            Clone.iAnzPara = Me.iAnzPara
            Clone.iAnzFlg = Me.iAnzFlg
            Clone.lStartPara = Me.lStartPara
            Clone.lStartFlg = Me.lStartFlg
            Clone.lStartData = Me.lStartData
            Clone.lLgData = Me.lLgData
        End Function

#End Region 'ISimpleCloneable(Of ServiceVerwaltungF1)
    End Class

End Namespace
