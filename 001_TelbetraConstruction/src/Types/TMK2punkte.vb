' Holds a record of two Int16 codes, two three-element Single arrays, two more Int16 values and an
' Int32, and can clone itself and convert to undo bytes and back. Serialize sizes an ArchiveStream
' with SizeOf and writes satzart, lgtype, x, vs, schicht, iLfdNr and lspnr in that order.
' Deserialize reads the same sequence, so all three methods must keep one field list in one order.
' The arrays have a fixed length: the setters copy into them, and Clone copies element by element,
' so the copy owns separate arrays.
Option Explicit On
Option Strict On


Imports Telbetra.Framework.IO


Namespace Types

    Public NotInheritable Class TMK2punkte
        Implements ISimpleCloneable(Of TMK2punkte), ITransformable

        Private m_satzart As Int16
        Private m_lgtype As Int16
        ''' <summary>
        ''' Upper bound 2 gives x and vs three Singles each. SizeOf and Serialize count and write
        ''' all three.
        ''' </summary>
        Private m_x(2) As Single
        Private m_vs(2) As Single
        Private m_schicht As Int16
        Private m_iLfdNr As Int16
        Private m_lspnr As Int32
        ''' <summary>
        ''' Version returns this number. The bytes themselves carry no version, so a change of field
        ''' order or field set shows only through this value.
        ''' </summary>
        Private Const s_Version As Int32 = 1


        Public Sub New()
            Initialize(Of Single)(x, 0.0F)
            Initialize(Of Single)(vs, 0.0F)
        End Sub

        ''' <summary>
        ''' Skips the Initialize calls of the parameterless constructor. The arrays still exist from
        ''' the field initializers, and Deserialize reads their contents.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub


        Public Property satzart() As Int16
            Get
                Return m_satzart
            End Get
            Set(ByVal value As Int16)
                m_satzart = value
            End Set
        End Property

        Public Property lgtype() As Int16
            Get
                Return m_lgtype
            End Get
            Set(ByVal value As Int16)
                m_lgtype = value
            End Set
        End Property

        Public Property x() As Single()
            Get
                ' Returns the stored array, so writing x(0) changes this object directly.
                Return m_x
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Any length other than 3 throws, so the array keeps the three slots that
                ' Serialize and Deserialize cover. Values are copied in, so later changes to the
                ' caller's array do not reach this object.
                If (m_x.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array kopieren
                Array.Copy(value, m_x, value.Length)
            End Set
        End Property

        Public Property vs() As Single()
            Get
                Return m_vs
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (m_vs.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                ' Array kopieren
                Array.Copy(value, m_vs, value.Length)
            End Set
        End Property

        Public Property schicht() As Int16
            Get
                Return m_schicht
            End Get
            Set(ByVal value As Int16)
                m_schicht = value
            End Set
        End Property

        Public Property iLfdNr() As Int16
            Get
                Return m_iLfdNr
            End Get
            Set(ByVal value As Int16)
                m_iLfdNr = value
            End Set
        End Property

        Public Property lspnr() As Int32
            Get
                Return m_lspnr
            End Get
            Set(ByVal value As Int32)
                m_lspnr = value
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

            ' The reads follow Serialize's order, with both arrays between lgtype and schicht. The
            ' Finally block closes the stream even if a read fails, and the exception still
            ' reaches the caller.
            Try
                Utility.Deserialize(Of Int16)(arch, satzart)
                Utility.Deserialize(Of Int16)(arch, lgtype)
                Utility.Deserialize(Of Single)(arch, x)
                Utility.Deserialize(Of Single)(arch, vs)
                Utility.Deserialize(Of Int16)(arch, schicht)
                Utility.Deserialize(Of Int16)(arch, iLfdNr)
                Utility.Deserialize(Of Int32)(arch, lspnr)
            Finally
                arch.Flush()
                arch.Close()
            End Try
        End Sub


        Public Function Clone() As TMK2punkte Implements ISimpleCloneable(Of TMK2punkte).Clone
            Dim returnValue As New TMK2punkte

            With returnValue
                .satzart = satzart
                .lgtype = lgtype
                ' Me.x names this object's array as the source and .x the copy's own array as the
                ' target, so no array is shared.
                Array.Copy(Me.x, .x, Me.x.Length)
                Array.Copy(vs, .vs, vs.Length)
                .schicht = schicht
                .iLfdNr = iLfdNr
                .lspnr = lspnr
            End With 'returnValue

            Return (returnValue)
        End Function


        ''' <summary>
        ''' Ermittelt die Größe der Object-Transformation in Bytes.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' Must add up the same seven fields that Serialize writes, with each array counted
            ' whole, because the result sizes the stream in Serialize.
            Return (Utility.SizeOf(Of Int16)(satzart) + _
                    Utility.SizeOf(Of Int16)(lgtype) + _
                    Utility.SizeOf(Of Single)(x) + _
                    Utility.SizeOf(Of Single)(vs) + _
                    Utility.SizeOf(Of Int16)(schicht) + _
                    Utility.SizeOf(Of Int16)(iLfdNr) + _
                    Utility.SizeOf(Of Int32)(lspnr))
        End Function


        ''' <summary>
        ''' Wandelt die Eigenschaften in Undo-Daten um.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim arch As New ArchiveStream(Me.SizeOf())
            Dim returnValue As Byte() = Nothing

            Try
                With arch
                    .WriteBytes(Utility.Serialize(Of Int16)(satzart))
                    .WriteBytes(Utility.Serialize(Of Int16)(lgtype))
                    .WriteBytes(Utility.Serialize(Of Single)(x))
                    .WriteBytes(Utility.Serialize(Of Single)(vs))
                    .WriteBytes(Utility.Serialize(Of Int16)(schicht))
                    .WriteBytes(Utility.Serialize(Of Int16)(iLfdNr))
                    .WriteBytes(Utility.Serialize(Of Int32)(lspnr))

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
