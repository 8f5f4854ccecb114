' Defines two records that share the same members: three Short values and five arrays, each with
' indices 0 and 1. lsmSprossenbilderVgl keeps its profile numbers in a plain String array and can
' only be cloned. lsmSprossenbilder keeps them in a FixedStringCollection and also converts to and
' from bytes through ITransformable. Its Serialize, SizeOf and Deserialize handle the eight
' members in one shared order. In both classes the array setters copy into the existing arrays, so
' each array keeps its two elements, and the getters hand out those live arrays.
#Region "Imports"

Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

#End Region

Namespace Types
    Public NotInheritable Class lsmSprossenbilderVgl
        Implements ISimpleCloneable(Of lsmSprossenbilderVgl)

        Private m_iAnzBild As Short
        Private m_iArt As Short
        Private m_iDurch As Short
        ''' <summary>
        ''' An upper bound of 1 gives each of these arrays two elements; the setters below never
        ''' replace them, they only copy into them.
        ''' </summary>
        Private m_iAnz(1) As Short
        Private m_iVariante(1) As Short
        Private m_iTyp(1) As Short
        Private m_eBreite(1) As Single
        Private m_sProfilNr(1) As String

        ''' <summary>
        ''' Fills every element explicitly; for sProfilNr this matters, since String elements would
        ''' otherwise start as Nothing rather than String.Empty.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Of Short)(Me.iAnz, 0)
            Utility.Initialize(Of Short)(Me.iVariante, 0)
            Utility.Initialize(Of Short)(Me.iTyp, 0)
            Utility.Initialize(Of Single)(Me.eBreite, 0!)
            Utility.Initialize(Of String)(Me.sProfilNr, String.Empty)
        End Sub

        Public Property iAnzBild() As Short
            Get
                Return Me.m_iAnzBild
            End Get
            Set(ByVal value As Short)
                Me.m_iAnzBild = value
            End Set
        End Property

        Public Property iArt() As Short
            Get
                Return Me.m_iArt
            End Get
            Set(ByVal value As Short)
                Me.m_iArt = value
            End Set
        End Property

        Public Property iDurch() As Short
            Get
                Return Me.m_iDurch
            End Get
            Set(ByVal value As Short)
                Me.m_iDurch = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the internal array itself, so writing to an element of the result
        ''' changes this object. The setter copies element by element and rejects Nothing or any
        ''' length other than two; for example, a three-element array raises
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Property iAnz() As Short()
            Get
                Return Me.m_iAnz
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_iAnz.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_iAnz, value.Length)
            End Set
        End Property

        Public Property iVariante() As Short()
            Get
                Return Me.m_iVariante
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_iVariante.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_iVariante, value.Length)
            End Set
        End Property

        Public Property iTyp() As Short()
            Get
                Return Me.m_iTyp
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_iTyp.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_iTyp, value.Length)
            End Set
        End Property

        Public Property eBreite() As Single()
            Get
                Return Me.m_eBreite
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_eBreite.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_eBreite, value.Length)
            End Set
        End Property

        Public Property sProfilNr() As String()
            Get
                Return Me.m_sProfilNr
            End Get
            Set(ByVal value As String())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_sProfilNr.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                ' Copies only the string references, but Strings cannot be changed in place, so
                ' this object's values stay independent of later changes to the caller's array.
                Array.Copy(value, Me.m_sProfilNr, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Builds a fresh instance whose arrays already hold two elements, then copies into those
        ''' arrays, so the clone shares no array with this object.
        ''' </summary>
        Public Function Clone() As lsmSprossenbilderVgl Implements ISimpleCloneable(Of lsmSprossenbilderVgl).Clone
            Dim clnObj As New lsmSprossenbilderVgl()

            clnObj.iAnzBild = Me.iAnzBild
            clnObj.iArt = Me.iArt
            clnObj.iDurch = Me.iDurch

            Array.Copy(Me.iAnz, clnObj.iAnz, Me.iAnz.Length)
            Array.Copy(Me.iVariante, clnObj.iVariante, Me.iVariante.Length)
            Array.Copy(Me.iTyp, clnObj.iTyp, Me.iTyp.Length)
            Array.Copy(Me.eBreite, clnObj.eBreite, Me.eBreite.Length)
            ' The string array goes through Utility.Clone with the clone's array as target, while
            ' the value arrays above use Array.Copy.
            Utility.Clone(Me.sProfilNr, clnObj.sProfilNr)

            Return clnObj
        End Function
    End Class

    Public NotInheritable Class lsmSprossenbilder
        Implements ISimpleCloneable(Of lsmSprossenbilder), ITransformable

        Private m_iAnzBild As Short
        Private m_iArt As Short
        Private m_iDurch As Short
        Private m_iAnz(1) As Short
        Private m_iVariante(1) As Short
        Private m_iTyp(1) As Short
        Private m_eBreite(1) As Single
        ''' <summary>
        ''' Unlike the array fields, this member is replaced whole by its setter rather than copied
        ''' into.
        ''' </summary>
        Private m_sProfilNr As New FixedStringCollection(1, 11)

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' No string array needs filling here, because m_sProfilNr is created by its field
        ''' initializer.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(Of Short)(Me.iAnz, CShort(0))
            Utility.Initialize(Of Short)(Me.iVariante, CShort(0))
            Utility.Initialize(Of Short)(Me.iTyp, CShort(0))
            Utility.Initialize(Of Single)(Me.eBreite, CSng(0))
        End Sub

        ''' <summary>
        ''' Field initializers have already created the two-element arrays and the collection by the
        ''' time Deserialize runs.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        Public Property iAnzBild() As Short
            Get
                Return Me.m_iAnzBild
            End Get
            Set(ByVal value As Short)
                Me.m_iAnzBild = value
            End Set
        End Property

        Public Property iArt() As Short
            Get
                Return Me.m_iArt
            End Get
            Set(ByVal value As Short)
                Me.m_iArt = value
            End Set
        End Property

        Public Property iDurch() As Short
            Get
                Return Me.m_iDurch
            End Get
            Set(ByVal value As Short)
                Me.m_iDurch = value
            End Set
        End Property

        Public Property iAnz() As Short()
            Get
                Return Me.m_iAnz
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_iAnz.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_iAnz, value.Length)
            End Set
        End Property

        Public Property iVariante() As Short()
            Get
                Return Me.m_iVariante
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_iVariante.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_iVariante, value.Length)
            End Set
        End Property

        Public Property iTyp() As Short()
            Get
                Return Me.m_iTyp
            End Get
            Set(ByVal value As Short())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_iTyp.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_iTyp, value.Length)
            End Set
        End Property

        Public Property eBreite() As Single()
            Get
                Return Me.m_eBreite
            End Get
            Set(ByVal value As Single())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_eBreite.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_eBreite, value.Length)
            End Set
        End Property

        Public Property sProfilNr() As FixedStringCollection
            Get
                Return Me.m_sProfilNr
            End Get
            Set(ByVal value As FixedStringCollection)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Keeps the caller's collection itself, not a copy, so later changes to it show up
                ' in this record; Clone therefore calls sProfilNr.Clone rather than passing the
                ' reference on.
                Me.m_sProfilNr = value
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the members in the order Serialize writes them and SizeOf counts them. Array
        ''' properties are passed here, so any array written back through a setter must still have
        ''' two elements, or ArgumentOutOfRangeException is raised.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)

            Try
                Utility.Deserialize(stream, Me.iAnzBild)
                Utility.Deserialize(stream, Me.iArt)
                Utility.Deserialize(stream, Me.iDurch)
                Utility.Deserialize(stream, Me.iAnz)
                Utility.Deserialize(stream, Me.iVariante)
                Utility.Deserialize(stream, Me.iTyp)
                Utility.Deserialize(stream, Me.eBreite)
                Utility.Deserialize(stream, Me.sProfilNr)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As lsmSprossenbilder Implements ISimpleCloneable(Of lsmSprossenbilder).Clone
            ' The arrays of the new instance are filled by Array.Copy with the source Length,
            ' which only works because source and target are both two elements long.
            Dim clnObj As New lsmSprossenbilder()

            clnObj.iAnzBild = Me.iAnzBild
            clnObj.iArt = Me.iArt
            clnObj.iDurch = Me.iDurch
            Array.Copy(Me.iAnz, clnObj.iAnz, Me.iAnz.Length)
            Array.Copy(Me.iVariante, clnObj.iVariante, Me.iVariante.Length)
            Array.Copy(Me.iTyp, clnObj.iTyp, Me.iTyp.Length)
            Array.Copy(Me.eBreite, clnObj.eBreite, Me.eBreite.Length)
            clnObj.sProfilNr = Me.sProfilNr.Clone

            Return clnObj
        End Function

        ''' <summary>
        ''' Each term is Utility.SizeOf of one member, in write order. The sum becomes the capacity
        ''' that Serialize gives its ArchiveStream, so adding a member means adding it here, in
        ''' Serialize and in Deserialize.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return New Integer() _
            { _
                Utility.SizeOf(Me.iAnzBild), _
                Utility.SizeOf(Me.iArt), _
                Utility.SizeOf(Me.iDurch), _
                Utility.SizeOf(Me.iAnz), _
                Utility.SizeOf(Me.iVariante), _
                Utility.SizeOf(Me.iTyp), _
                Utility.SizeOf(Me.eBreite), _
                Utility.SizeOf(Me.sProfilNr)}.Sum()
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(Me.SizeOf())
            ' Stays Nothing only until ToArray runs. On a failed write, the Finally closes the
            ' stream and the exception propagates, so Return is never reached with Nothing.
            Dim rtnValue() As Byte = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(Me.iAnzBild))
                stream.WriteBytes(Utility.Serialize(Me.iArt))
                stream.WriteBytes(Utility.Serialize(Me.iDurch))
                ' The four arrays are written after the three Shorts and before the profile
                ' collection, and Deserialize relies on this exact order.
                stream.WriteBytes(Utility.Serialize(Me.iAnz))
                stream.WriteBytes(Utility.Serialize(Me.iVariante))
                stream.WriteBytes(Utility.Serialize(Me.iTyp))
                stream.WriteBytes(Utility.Serialize(Me.eBreite))
                stream.WriteBytes(Utility.Serialize(Me.sProfilNr))

                rtnValue = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return rtnValue
        End Function
    End Class
End Namespace
