' Describes one bar placement by ten Char and Short values and gives it value semantics. The = and
' <> operators and both Equals overloads compare all ten fields, so a Clone compares equal to its
' original while being a different object. Serialize writes the same ten fields, Deserialize reads
' them (the byte-array constructor also uses it), and SizeOf sums them, always in the order bezug,
' schnittbogen, ecke1, ecke2, seite1, seite2, vonseite, lage1, lage2, stich. The operators route
' through the typed Equals, and Equals(Object) forwards to it after a type check.
Namespace Types

    ''' <summary>
    ''' NotInheritable, so the GetType comparison in Equals(Object) amounts to testing whether obj
    ''' is a Sprosseneinzellage.
    ''' </summary>
    Public NotInheritable Class Sprosseneinzellage
        Implements ISimpleCloneable(Of Sprosseneinzellage)
        Implements ITransformable
        Implements IEquatable(Of Sprosseneinzellage)

#Region "Operatoren"

        ''' <summary>
        ''' Two Nothing operands are equal; a Nothing left operand alone gives False.
        ''' </summary>
        Public Shared Operator =(ByVal left As Sprosseneinzellage, ByVal right As Sprosseneinzellage) As Boolean
            Dim result As Boolean = False

            ' Because right is declared as Sprosseneinzellage, the typed Equals overload is
            ' chosen; it returns False for a Nothing right operand, so x = Nothing is False for
            ' any non-Nothing x.
            If (Not ReferenceEquals(left, Nothing)) Then
                result = left.Equals(right)
            Else
                result = ReferenceEquals(right, Nothing)
            End If
            Return result
        End Operator

        ''' <summary>
        ''' Always gives the opposite of =, including when either side is Nothing.
        ''' </summary>
        Public Shared Operator <>(ByVal left As Sprosseneinzellage, ByVal right As Sprosseneinzellage) As Boolean
            Dim result As Boolean = False

            If (Not ReferenceEquals(left, Nothing)) Then
                ' Negates the typed Equals directly instead of calling =, so both operators must
                ' be kept in step if the comparison rules change.
                result = Not left.Equals(right)
            Else
                result = Not ReferenceEquals(right, Nothing)
            End If
            Return result
        End Operator

#End Region ' Operatoren

#Region "Klassenspezifische Konstanten"

        '-----------------------------------------------------------------------------------
        '   Klassenspezifische Konstanten
        '-----------------------------------------------------------------------------------
        Private Const s_Version As Integer = 1

#End Region ' Klassenspezifische Konstanten

#Region "Konstruktoren"

        '-----------------------------------------------------------------------------------
        '   Konstruktoren
        '-----------------------------------------------------------------------------------
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills all ten fields from the bytes, which must have been produced by Serialize with the
        ''' same field order and types.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region ' Konstruktoren 

#Region "Member"

        '-----------------------------------------------------------------------------------
        '   Member
        '-----------------------------------------------------------------------------------
        Private m_bezug As Char
        ''' <summary>
        ''' The five Char fields (bezug, schnittbogen, lage1, lage2, stich) and the five Short
        ''' fields (ecke1, ecke2, seite1, seite2, vonseite) each go through the matching typed
        ''' Utility calls in Deserialize, SizeOf and Serialize.
        ''' </summary>
        Private m_schnittbogen As Char
        Private m_ecke1 As Short
        Private m_ecke2 As Short
        Private m_seite1 As Short
        Private m_seite2 As Short
        Private m_vonseite As Short
        Private m_lage1 As Char
        Private m_lage2 As Char
        Private m_stich As Char

#End Region ' Member

#Region "Eigenschaften"

        '-----------------------------------------------------------------------------------
        '   Eigenschaften
        '-----------------------------------------------------------------------------------
        Public Property bezug() As Char
            Get
                Return m_bezug
            End Get
            Set(ByVal value As Char)
                m_bezug = value
            End Set
        End Property

        Public Property schnittbogen() As Char
            Get
                Return m_schnittbogen
            End Get
            Set(ByVal value As Char)
                m_schnittbogen = value
            End Set
        End Property

        Public Property ecke1() As Short
            Get
                Return m_ecke1
            End Get
            Set(ByVal value As Short)
                m_ecke1 = value
            End Set
        End Property

        Public Property ecke2() As Short
            Get
                Return m_ecke2
            End Get
            Set(ByVal value As Short)
                m_ecke2 = value
            End Set
        End Property

        Public Property seite1() As Short
            Get
                Return m_seite1
            End Get
            Set(ByVal value As Short)
                m_seite1 = value
            End Set
        End Property

        Public Property seite2() As Short
            Get
                Return m_seite2
            End Get
            Set(ByVal value As Short)
                m_seite2 = value
            End Set
        End Property

        Public Property vonseite() As Short
            Get
                Return m_vonseite
            End Get
            Set(ByVal value As Short)
                m_vonseite = value
            End Set
        End Property

        Public Property lage1() As Char
            Get
                Return m_lage1
            End Get
            Set(ByVal value As Char)
                m_lage1 = value
            End Set
        End Property

        Public Property lage2() As Char
            Get
                Return m_lage2
            End Get
            Set(ByVal value As Char)
                m_lage2 = value
            End Set
        End Property

        Public Property stich() As Char
            Get
                Return m_stich
            End Get
            Set(ByVal value As Char)
                m_stich = value
            End Set
        End Property

#End Region ' Eigenschaften 

#Region "Implementierung von ITransformable"

        '-----------------------------------------------------------------------------------
        '   Member von ITransformable
        '-----------------------------------------------------------------------------------
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim data As Telbetra.Framework.IO.ArchiveStream = New Telbetra.Framework.IO.ArchiveStream(transformation)
            Try
                ' The read order (Char, Char, five Shorts, Char, Char, Char) must match Serialize.
                ' Each property is passed as the target, and if that parameter is ByRef, Visual
                ' Basic assigns the result back through the setter after the call.
                Utility.Deserialize(Of Char)(data, Me.bezug)
                Utility.Deserialize(Of Char)(data, Me.schnittbogen)
                Utility.Deserialize(Of Short)(data, Me.ecke1)
                Utility.Deserialize(Of Short)(data, Me.ecke2)
                Utility.Deserialize(Of Short)(data, Me.seite1)
                Utility.Deserialize(Of Short)(data, Me.seite2)
                Utility.Deserialize(Of Short)(data, Me.vonseite)
                Utility.Deserialize(Of Char)(data, Me.lage1)
                Utility.Deserialize(Of Char)(data, Me.lage2)
                Utility.Deserialize(Of Char)(data, Me.stich)
            Finally
                ' Runs even when a read throws on short input, so the stream is always closed; the
                ' exception still reaches the caller.
                data.Flush()
                data.Close()
            End Try
        End Sub

#End Region ' Implementierung von ITransformable

#Region "Implementierung von ISimpleCloneable(Of Sprosseneinzellage)"

        Public Function Clone() As Sprosseneinzellage Implements ISimpleCloneable(Of Sprosseneinzellage).Clone
            ' Copies the ten value-type fields through the setters; the result is a different
            ' object that the = operator and Equals report as equal to this one.
            Dim data As New Sprosseneinzellage

            data.bezug = Me.bezug
            data.schnittbogen = Me.schnittbogen
            data.ecke1 = Me.ecke1
            data.ecke2 = Me.ecke2
            data.seite1 = Me.seite1
            data.seite2 = Me.seite2
            data.vonseite = Me.vonseite
            data.lage1 = Me.lage1
            data.lage2 = Me.lage2
            data.stich = Me.stich

            Return data
        End Function

#End Region ' Implementierung von ISimpleCloneable(Of Sprosseneinzellage)

#Region "Implementierung von ITransformable"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Serialize uses this sum as the initial stream size, so its field list must match the
            ' one written there.
            Dim size As Integer = 0

            size += Utility.SizeOf(Of Char)(Me.bezug)
            size += Utility.SizeOf(Of Char)(Me.schnittbogen)
            size += Utility.SizeOf(Of Short)(Me.ecke1)
            size += Utility.SizeOf(Of Short)(Me.ecke2)
            size += Utility.SizeOf(Of Short)(Me.seite1)
            size += Utility.SizeOf(Of Short)(Me.seite2)
            size += Utility.SizeOf(Of Short)(Me.vonseite)
            size += Utility.SizeOf(Of Char)(Me.lage1)
            size += Utility.SizeOf(Of Char)(Me.lage2)
            size += Utility.SizeOf(Of Char)(Me.stich)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim data As Telbetra.Framework.IO.ArchiveStream = New Telbetra.Framework.IO.ArchiveStream(SizeOf)
            Dim result As Byte() = Nothing
            Try
                ' Writes in the same order Deserialize reads; for a stored value such as ecke1 =
                ' 3, the bytes from Utility.Serialize(Of Short) go in the third slot, after the
                ' two Char values.
                data.WriteBytes(Utility.Serialize(Of Char)(Me.bezug))
                data.WriteBytes(Utility.Serialize(Of Char)(Me.schnittbogen))
                data.WriteBytes(Utility.Serialize(Of Short)(Me.ecke1))
                data.WriteBytes(Utility.Serialize(Of Short)(Me.ecke2))
                data.WriteBytes(Utility.Serialize(Of Short)(Me.seite1))
                data.WriteBytes(Utility.Serialize(Of Short)(Me.seite2))
                data.WriteBytes(Utility.Serialize(Of Short)(Me.vonseite))
                data.WriteBytes(Utility.Serialize(Of Char)(Me.lage1))
                data.WriteBytes(Utility.Serialize(Of Char)(Me.lage2))
                data.WriteBytes(Utility.Serialize(Of Char)(Me.stich))

                ' result stays Nothing until every write succeeds; a failing write leaves through
                ' the Finally block with its exception instead of returning.
                result = data.ToArray
            Finally
                data.Flush()
                data.Close()
            End Try
            Return result
        End Function

#End Region ' Implementierung von ITransformable

#Region "Implementierung von System.Object"

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim result As Boolean = False

            ' Requires the runtime type of obj to equal this one; a non-Nothing object of any
            ' other type, for example a String, gives False without comparing any fields.
            If (Not ReferenceEquals(obj, Nothing) AndAlso Me.GetType.Equals(obj.GetType)) Then
                ' CType yields a Sprosseneinzellage, so overload resolution calls the IEquatable
                ' Equals below rather than recursing into this method.
                result = Equals(CType(obj, Sprosseneinzellage))
            End If

            Return result
        End Function

#End Region ' Implementierung von System.Object

#Region "Implementierung von System.IEquatable(Of Sprosseneinzellage)"

        Public Overloads Function Equals(ByVal other As Sprosseneinzellage) As Boolean Implements IEquatable(Of Sprosseneinzellage).Equals
            Dim result As Boolean = False

            ' Nothing is never equal to an instance, which is what makes x = Nothing False in the
            ' operator above.
            If Not ReferenceEquals(other, Nothing) Then
                ' The same-object shortcut skips the ten comparisons.
                If (ReferenceEquals(other, Me)) Then
                    result = True
                ElseIf ((other.bezug = Me.bezug) And
                        (other.schnittbogen = Me.schnittbogen) And
                        (other.ecke1 = Me.ecke1) And
                        (other.ecke2 = Me.ecke2) And
                        (other.seite1 = Me.seite1) And
                        (other.seite2 = Me.seite2) And
                        (other.vonseite = Me.vonseite) And
                        (other.lage1 = Me.lage1) And
                        (other.lage2 = Me.lage2) And
                        (other.stich = Me.stich)) Then
                    ' Reached only when all ten fields match. And evaluates every comparison,
                    ' which gives the same result as AndAlso here because the compared getters
                    ' only return fields. Example: two records that differ only in stich ('A'
                    ' versus 'B') give False.
                    result = True
                End If
            End If

            Return result
        End Function

#End Region ' Implementierung von System.IEquatable(Of Sprosseneinzellage)

    End Class

End Namespace
