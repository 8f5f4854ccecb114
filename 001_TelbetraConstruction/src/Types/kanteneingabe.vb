' Holds a record of three Short values, a 6-character text and a Single value, with byte
' serialization, cloning and value equality. Serialize and Deserialize use the same field order,
' and SizeOf sizes the output buffer. Equality compares all five fields. The = and <> operators
' handle Nothing first and then route through the typed Equals, and Equals(Object) forwards to the
' typed Equals only when the runtime types match.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class kanteneingabe
        Implements ISimpleCloneable(Of kanteneingabe)
        Implements ITransformable
        Implements IEquatable(Of kanteneingabe)

#Region "Operatoren"

        ''' <summary>
        ''' Nothing = Nothing gives True; Nothing on the left alone gives False.
        ''' </summary>
        Public Shared Operator =(ByVal left As kanteneingabe, ByVal right As kanteneingabe) As Boolean
            Dim valueEqual As Boolean = False

            If (Not Object.ReferenceEquals(left, Nothing)) Then
                ' The call resolves to the typed Equals overload, which returns False when right
                ' is Nothing.
                valueEqual = left.Equals(right)
            Else
                valueEqual = Object.ReferenceEquals(right, Nothing)
            End If
            Return valueEqual
        End Operator

        ''' <summary>
        ''' Always gives the opposite of =, including when either side is Nothing.
        ''' </summary>
        Public Shared Operator <>(ByVal left As kanteneingabe, ByVal right As kanteneingabe) As Boolean
            Dim valueEqual As Boolean = False

            If (Not Object.ReferenceEquals(left, Nothing)) Then
                valueEqual = Not left.Equals(right)
            Else
                valueEqual = Not Object.ReferenceEquals(right, Nothing)
            End If
            Return valueEqual
        End Operator

#End Region

#Region "Variablen & Properties"

        Private m_iBldrNr As Short
        Property iBldrNr() As Short
            Get
                Return Me.m_iBldrNr
            End Get
            Set(ByVal value As Short)
                Me.m_iBldrNr = value
            End Set
        End Property

        Private m_iEax As Short
        Property iEax() As Short
            Get
                Return Me.m_iEax
            End Get
            Set(ByVal value As Short)
                Me.m_iEax = value
            End Set
        End Property

        Private m_iEay As Short
        Property iEay() As Short
            Get
                Return Me.m_iEay
            End Get
            Set(ByVal value As Short)
                Me.m_iEay = value
            End Set
        End Property

        ''' <summary>
        ''' The length 6 is fixed here, and the setter rebuilds every assigned text at this length.
        ''' </summary>
        Private m_sEingabe As New Construction.Text.FixedString(6)
        Property sEingabe() As Construction.Text.FixedString
            Get
                Return Me.m_sEingabe
            End Get
            Set(ByVal value As Construction.Text.FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                Me.m_sEingabe = New Construction.Text.FixedString(Me.m_sEingabe.Length, value)
            End Set
        End Property

        Private m_eWert As Single
        Property eWert() As Single
            Get
                Return Me.m_eWert
            End Get
            Set(ByVal value As Single)
                Me.m_eWert = value
            End Set
        End Property

#End Region

#Region "Konstruktoren"

        Public Sub New()
            ' Leerer Standardkonstruktor
        End Sub

        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable"

        Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim archive As New ArchiveStream(transformation)

            Try
                ' Rückübersetzung in die Daten
                Utility.Deserialize(archive, iBldrNr)
                ' The read order matches Serialize: iBldrNr, iEax, iEay, sEingabe, eWert.
                Utility.Deserialize(archive, iEax)
                Utility.Deserialize(archive, iEay)
                Utility.Deserialize(archive, sEingabe)
                Utility.Deserialize(archive, eWert)

            Finally
                ' Closed in Finally, so a failed read still releases the stream before the
                ' exception passes on to the caller.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region

#Region "ICloneable"

        Public Function Clone() As kanteneingabe Implements ISimpleCloneable(Of kanteneingabe).Clone
            ' sEingabe is cloned and then rebuilt by its setter, so the copy owns its own
            ' FixedString.
            Return New kanteneingabe With {.iBldrNr = Me.iBldrNr, .iEax = Me.iEax, .iEay = Me.iEay, .sEingabe = Me.sEingabe.Clone, .eWert = Me.eWert}
        End Function

#End Region

#Region "Transformation"

        ''' <summary>
        ''' Counts the same five fields that Serialize writes, and the result sizes its
        ''' ArchiveStream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0

            size += Utility.SizeOf(Me.iBldrNr)
            size += Utility.SizeOf(Me.iEax)
            size += Utility.SizeOf(Me.iEay)
            size += Utility.SizeOf(Me.sEingabe)
            size += Utility.SizeOf(Me.eWert)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(Me.SizeOf())
            Dim array() As Byte = Nothing

            ' Datenübergabe in Archivstream
            Try
                archive.WriteBytes(Utility.Serialize(Me.iBldrNr))
                archive.WriteBytes(Utility.Serialize(Me.iEax))
                archive.WriteBytes(Utility.Serialize(Me.iEay))
                archive.WriteBytes(Utility.Serialize(Me.sEingabe))
                archive.WriteBytes(Utility.Serialize(Me.eWert))

                array = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return array
        End Function

#End Region

#Region "Überschriebene Object Methoden"

        ''' <summary>
        ''' Gives False for Nothing or for an object of another type.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim valueEqual As Boolean = False

            If (Not Object.ReferenceEquals(obj, Nothing)) Then
                ' Compares the exact runtime types. Because the class is NotInheritable, a match
                ' means obj is a kanteneingabe, so the CType below cannot fail.
                Dim t1 As System.Type = Me.GetType()
                Dim t2 As System.Type = obj.GetType()

                If (t1.Equals(t2)) Then
                    valueEqual = Me.Equals(CType(obj, kanteneingabe))
                End If
            End If
            Return valueEqual
        End Function

        Public Overloads Function Equals(ByVal other As kanteneingabe) As Boolean Implements IEquatable(Of kanteneingabe).Equals
            Dim valueEqual As Boolean = False

            If (Not Object.ReferenceEquals(other, Nothing)) Then
                ' The reference check makes an instance equal to itself even when eWert is NaN.
                ' The field comparison below would reject that case, because NaN = NaN is False
                ' for Single.
                If Object.ReferenceEquals(other, Me) Then
                    valueEqual = True
                Else
                    ' And (not AndAlso) evaluates all five comparisons even after one fails, and
                    ' sEingabe is compared with FixedString's own = operator. For example, two
                    ' instances that differ only in eWert, 1.5F versus 2.5F, are unequal.
                    If other.iBldrNr = iBldrNr _
                        And other.iEax = iEax _
                        And other.iEay = iEay _
                        And other.sEingabe = sEingabe _
                        And other.eWert = eWert Then

                        valueEqual = True
                    End If
                End If
            End If

            Return valueEqual
        End Function

#End Region

    End Class

End Namespace
