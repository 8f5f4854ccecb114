Option Explicit On
Option Infer Off
Option Strict On

Imports System.ServiceModel

Imports Telbetra.Framework
Imports Telbetra.Construction.IO
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO


Namespace Types
''' -------------------------------------------------------------------------------------------------
''' <summary>
'''     Dieser Typ wird für die Angabe einer Luftkoordinaten-Eingabe verwendet.
''' </summary>
''' -------------------------------------------------------------------------------------------------
Public NotInheritable Class lufteingabe : Implements ISimpleCloneable(Of lufteingabe)
    Implements ITransformable
    Implements IEquatable(Of lufteingabe)

    Private Const s_Version As Integer = 1

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Vergleicht zwei Instanzen vom Typ 'lufteingabe'.
    ''' </summary>
    ''' <param name="left">Die erste Instanz.</param>
    ''' <param name="right">Die zweite Instanz.</param>
    ''' <returns>
    '''     True, wenn die zweite Instanz zur ersten äquivalent ist, ansonsten False.
    ''' </returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Shared Operator =(ByVal left As lufteingabe, ByVal right As lufteingabe) As Boolean
        Dim r As Boolean = False

        ' Calling Equals on left would fail for Nothing, so left is checked first. Two Nothing
        ' operands compare equal; one Nothing and one instance do not.
        If (Not ReferenceEquals(left, Nothing)) Then
            r = left.Equals(right)
        Else
            ' Die erste Instanz ist Nothing, es kann dennoch True zurückgegeben
            ' werden, wenn auch die zweite Instanz Nothing ist - also referentiell
            ' gleich 'Nothing'.
            r = ReferenceEquals(right, Nothing)
        End If

        Return r
    End Operator

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Vergleicht zwei Instanzen vom Typ 'lufteingabe'.
    ''' </summary>
    ''' <param name="left">Die erste Instanz.</param>
    ''' <param name="right">Die zweite Instanz.</param>
    ''' <returns>
    '''     True, wenn die zweite Instanz NICHT zur ersten äquivalent ist, ansonsten False.
    ''' </returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Shared Operator <>(ByVal left As lufteingabe, ByVal right As lufteingabe) As Boolean
        Dim r As Boolean = False

        ' This is the exact negation of =. Nothing against Nothing gives False, and Nothing
        ' against an instance gives True.
        If (Not ReferenceEquals(left, Nothing)) Then
            r = (Not left.Equals(right))
        Else
            ' Die erste Instanz ist Nothing, es kann dennoch False zurückgegeben
            ' werden, wenn auch die zweite Instanz Nothing ist - also referentiell
            ' gleich 'Nothing'.
            r = (Not ReferenceEquals(right, Nothing))
        End If

        Return r
    End Operator

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Initialisiert eine neue Instanz der lufteingabe-Klasse.
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()
    End Sub

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Initialisiert eine neue Instanz der lufteingabe-Klasse.
    ''' </summary>
    ''' <param name="transformation">Die serialisierte Instanz.</param>
    ''' <exception cref="System.ArgumentNullException"></exception>
    ''' <exception cref="System.ArgumentOutOfRangeException"></exception>
    ''' <exception cref="System.InvalidOperationException"></exception>
    ''' -------------------------------------------------------------------------------------------------
    Public Sub New(ByVal transformation As Byte())
        MyBase.New()

        ' Field initializers have already created the four-character eingabe, so it is not Nothing
        ' when Deserialize runs.
        Deserialize(transformation)
    End Sub


#Region "'eax'"

    Public Property eax() As Short
        Get
            Return m_eax
        End Get

        Set(ByVal value As Short)
            m_eax = value
        End Set
    End Property : Private m_eax As Short

#End Region

#Region "'eay'"

    Public Property eay() As Short
        Get
            Return m_eay
        End Get

        Set(ByVal value As Short)
            m_eay = value
        End Set
    End Property : Private m_eay As Short

#End Region

#Region "'eingabe'"

    Public Property eingabe() As FixedString
        Get
            Return m_eingabe
        End Get

        Set(ByVal value As FixedString)
            ' Nothing is rejected, so eingabe is never Nothing once the instance exists.
            If (value Is Nothing) Then
                Throw New ArgumentNullException("value")
            End If

            ' Builds a new FixedString of the current length, 4 from the field initializer. The
            ' stored length therefore never changes, and the caller's object is not kept.
            Me.m_eingabe = New FixedString(Me.m_eingabe.Length, value)
        End Set
    End Property : Private m_eingabe As New FixedString(4)

#End Region

#Region "'ITransformable'-Implementierung"

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Ruft die Version der aktuellen Instanz ab. Dieser Member wird nicht serialisiert und kann
    '''     von den abgeleiteten Klassen ausgeblendet werden, um eigene Wertebereiche zu verwenden.
    ''' </summary>
    ''' <value>Die Versionsnummer.</value>
    ''' -------------------------------------------------------------------------------------------------
    Public ReadOnly Property Version As Integer Implements ITransformable.Version
        Get
            ' This is a constant for the type. Serialize writes no version into the bytes, so
            ' bytes of a changed layout cannot be told apart when reading.
            Return s_Version
        End Get
    End Property

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Rekonstruiert die akutelle Instanz aus einer übergebenen Transformation.
    ''' </summary>
    ''' <param name="transformation">Die serialisierte Instanz.</param>
    ''' <exception cref="System.ArgumentNullException"></exception>
    ''' <exception cref="System.ArgumentOutOfRangeException"></exception>
    ''' <exception cref="System.InvalidOperationException"></exception>
    ''' -------------------------------------------------------------------------------------------------
    Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
        Dim stream As New ArchiveStream(transformation)

        Try
            ' The read order eax, eay, eingabe must match the order in Serialize and SizeOf. Any
            ' change to one must be made in all three.
            Utility.Deserialize(Of Short)(stream, Me.eax)

            Utility.Deserialize(Of Short)(stream, Me.eay)

            Utility.Deserialize(stream, Me.eingabe)


        Finally
            ' Runs even when a read throws, so the stream is closed while the exception still
            ' propagates.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

#End Region

#Region "'ISimpleCloneable'-Implementierung"

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Erzeugt ein Duplikat der aktuellen Instanz.
    ''' </summary>
    ''' <returns>Eine Kopie der aktuellen Instanz.</returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Function Clone() As lufteingabe Implements ISimpleCloneable(Of lufteingabe).Clone
        Dim luftg As New lufteingabe

        luftg.eax = Me.eax

        luftg.eay = Me.eay

        ' The setter wraps the value in a new FixedString of length 4 again, so the clone shares
        ' no string object with the source.
        luftg.eingabe = Me.eingabe.Clone()

        Return luftg
    End Function

#End Region

#Region "'ITransformable'-Implementierung (Serialisierung)"

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Ermittlet die Größe (Ausdehnung) der aktuellen Instanz in Bytes.
    ''' </summary>
    ''' <returns>Die Größe der aktuellen Instanz in Bytes.</returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        Dim s As Integer = 0

        s += Utility.SizeOf(Me.eax)

        s += Utility.SizeOf(Me.eay)


        s += Utility.SizeOf(Me.eingabe)
        Return s
    End Function

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Serialisiert die aktuelle Instanz.
    ''' </summary>
    ''' <returns>Die serialisierte Instanz.</returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        Dim tb As Byte() = Nothing

        ' SizeOf is passed as the expected length, so it must cover exactly the fields written
        ' below.
        With New ArchiveStream(Me.SizeOf)
            Try
                .WriteBytes(Utility.Serialize(Me.eax))

                .WriteBytes(Utility.Serialize(Me.eay))


                .WriteBytes(Utility.Serialize(Me.eingabe))

                tb = .ToArray()

            Finally
                .Flush()
                .Close()
            End Try
        End With

        Return tb
    End Function

#End Region

#Region "'IEquatable(Of lufteingabe)'-Implementierung"

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Überprüft <paramref name="obj"/> auf Gleichheit mit der aktuellen Instanz.
    ''' </summary>
    ''' <param name="obj">Die Vergleichsangabe.</param>
    ''' <returns>
    '''     True, wenn <paramref name="obj"/> zur aktuellen Instanz äquivalent ist, ansonsten False.
    ''' </returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim r As Boolean = False

        ' Requires the exact runtime type. The class is NotInheritable, so only lufteingabe
        ' instances pass and the CType below cannot fail. Nothing gives False.
        If (Not ReferenceEquals(obj, Nothing) AndAlso Me.GetType.Equals(obj.GetType)) Then
            r = Me.Equals(CType(obj, lufteingabe))
        End If

        Return r
    End Function

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    '''     Überprüft <paramref name="other"/> auf Gleichheit mit der aktuellen Instanz.
    ''' </summary>
    ''' <param name="other">Die Vergleichsangabe.</param>
    ''' <returns>
    '''     True, wenn <paramref name="other"/> zur aktuellen Instanz äquivalent ist, ansonsten False.
    ''' </returns>
    ''' -------------------------------------------------------------------------------------------------
    Public Overloads Function Equals(ByVal other As lufteingabe) As Boolean _
        Implements IEquatable(Of lufteingabe).Equals
        Dim r As Boolean = False

        If (Not ReferenceEquals(other, Nothing)) Then
            ' The same instance is equal without comparing fields.
            If (ReferenceEquals(other, Me)) Then
                ' Referentiell gleich.
                r = True

            ElseIf ((other.eax = Me.eax) And _
                    (other.eay = Me.eay) And _
                    (other.eingabe = Me.eingabe)) Then
                ' Strukturell gleich.
                r = True

            Else
                ' Weder reverentiell noch strukturell gleich.
            End If

        Else
            ' 'other' ist Nothing.
        End If

        Return r
    End Function

#End Region

End Class
End Namespace
