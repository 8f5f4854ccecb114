Imports Telbetra.Construction.Text
Imports Telbetra.Framework

''' <summary>
''' Holds one MaterialType, which only the constructors set, so an instance never changes after
''' creation. Converts to and from the letters A, K, H, U and P.
''' </summary>
Public Class Material
    Implements System.ICloneable, System.IFormattable

#Region "ctor"

    ''' <overloads>
    ''' Initialisiert eine neue Instanz der <see cref="Material"/>-Klasse.
    ''' </overloads>
    ''' <param name="materialType">Gibt den <see cref="MaterialType"/> an.</param>
    ''' <summary>
    ''' Initialisiert eine neue Instanz der <see cref="Material"/>-Klasse anhand der
    ''' angegebenen Materialart(en).
    ''' </summary>
    Public Sub New(ByVal materialType As MaterialType)
        Me.MaterialType = materialType
    End Sub

    ''' <param name="other">
    ''' Eine <see cref="Material"/>-Instanz, aus der eine neue Instanz der <see cref="Material"/>-Klasse
    ''' initialisiert werden soll.
    ''' </param>
    ''' <summary>
    ''' Initialisiert eine neue Instanz der <see cref="Material"/>-Klasse, die mit einer vorhandenen
    ''' <see cref="Material"/>-Klasse identisch ist.
    ''' </summary>
    Public Sub New(ByVal other As Material)
        If other Is Nothing Then
            Throw New ArgumentNullException(NameOf(other))
        End If
        Me.MaterialType = other.MaterialType
    End Sub

#End Region

#Region "Type"

    Private m_MaterialType As MaterialType = MaterialType.Unknown


    ''' <summary>
    ''' Gets the <see cref="MaterialType"/> that is described by instance.
    ''' </summary>
    ''' <returns>
    ''' The <see cref="MaterialType"/> that is described by instance.
    ''' </returns>
    Public Property MaterialType() As MaterialType
        Get
            Return m_MaterialType
        End Get
        Private Set(value As MaterialType)
            m_MaterialType = value
        End Set
    End Property

    'Aluminium
    Public ReadOnly Property IsAluminum() As Boolean
        Get
            ' Bit test: true when every bit of Aluminum is set in MaterialType. A combined
            ' value can therefore report several materials at once.
            Return CBool((MaterialType And Construction.MaterialType.Aluminum) = Construction.MaterialType.Aluminum)
        End Get
    End Property

    ''' <summary>
    ''' The combination properties below only OR the single tests. The order of the names
    ''' carries no meaning, so IsWoodOrAluminum equals IsAluminumOrWood.
    ''' </summary>
    Public ReadOnly Property IsAluminumOrWood() As Boolean
        Get
            Return IsAluminum Or IsWood
        End Get
    End Property

    Public ReadOnly Property IsAluminumOrPlastics() As Boolean
        Get
            Return IsAluminum Or IsPlastics
        End Get
    End Property

    Public ReadOnly Property IsAluminumOrPlasticsOrAluPlus() As Boolean
        Get
            Return IsAluminum Or IsPlastics Or IsAluPlus
        End Get
    End Property

    Public ReadOnly Property IsAluminumOrWoodAluminum() As Boolean
        Get
            Return IsAluminum Or IsWoodAluminum
        End Get
    End Property


    Public ReadOnly Property IsAluminumOrPlasticsOrWoodAluminium() As Boolean
        Get
            Return IsAluminum Or IsPlastics Or IsWoodAluminum
        End Get
    End Property

    Public ReadOnly Property IsAluminumOrPlasticsOrWoodAluminiumOrAluPlus() As Boolean
        Get
            Return IsAluminum Or IsPlastics Or IsWoodAluminum Or IsAluPlus
        End Get
    End Property

    Public ReadOnly Property IsWood() As Boolean
        Get
            Return CBool((MaterialType And MaterialType.Wood) = MaterialType.Wood)
        End Get
    End Property

    Public ReadOnly Property IsWoodOrAluminum() As Boolean
        Get
            Return IsWood Or IsAluminum
        End Get
    End Property

    Public ReadOnly Property IsWoodOrPlastics() As Boolean
        Get
            Return IsWood Or IsPlastics
        End Get
    End Property

    Public ReadOnly Property IsWoodOrWoodAluminum() As Boolean
        Get
            Return IsWood Or IsWoodAluminum
        End Get
    End Property

    Public ReadOnly Property IsWoodOrAluPlus() As Boolean
        Get
            Return IsWood Or IsAluPlus
        End Get
    End Property

    Public ReadOnly Property IsWoodOrWoodAluminumOrAluPlus() As Boolean
        Get
            Return IsWood Or IsWoodAluminum Or IsAluPlus
        End Get
    End Property


    Public ReadOnly Property IsPlastics() As Boolean
        Get
            Return CBool((MaterialType And MaterialType.Plastics) = MaterialType.Plastics)
        End Get
    End Property


    Public ReadOnly Property IsPlasticsOrAluminum() As Boolean
        Get
            Return IsPlastics Or IsAluminum
        End Get
    End Property

    Public ReadOnly Property IsPlasticsOrWood() As Boolean
        Get
            Return IsPlastics Or IsWood
        End Get
    End Property

    Public ReadOnly Property IsPlasticsOrWoodAluminum() As Boolean
        Get
            Return IsPlastics Or IsWoodAluminum
        End Get
    End Property

    Public ReadOnly Property IsWoodAluminum() As Boolean
        Get
            Return CBool((MaterialType And MaterialType.WoodAluminum) = MaterialType.WoodAluminum)
        End Get
    End Property

    Public ReadOnly Property IsWoodAluminumOrAluminum() As Boolean
        Get
            Return IsWoodAluminum Or IsAluminum
        End Get
    End Property


    Public ReadOnly Property IsWoodAluminumOrPlastics() As Boolean
        Get
            Return IsWoodAluminum Or IsPlastics
        End Get
    End Property

    Public ReadOnly Property IsWoodAluminumOrWood() As Boolean
        Get
            Return IsWoodAluminum Or IsWood
        End Get
    End Property

    Public ReadOnly Property IsAluPlus() As Boolean
        Get
            Return CBool((MaterialType And MaterialType.AluPlus) = MaterialType.AluPlus)
        End Get
    End Property

#End Region

#Region "ICloneable Implementation"

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy constructor copies MaterialType, which is the only state, so the clone
        ' shares nothing with the original.
        Return New Material(Me)
    End Function

#End Region

#Region "Conversions"

    Private Overloads Function ToString(toLower As Boolean) As String
        Dim value As String = String.Empty
        If toLower Then
            ' Only exact single values map to a letter. Unknown, or any combination of flags,
            ' gives an empty string.
            Select Case MaterialType
                Case MaterialType.Aluminum
                    value = "a"
                Case MaterialType.Plastics
                    value = "k"
                Case MaterialType.Wood
                    value = "h"
                Case MaterialType.WoodAluminum
                    value = "u"
                Case MaterialType.AluPlus
                    value = "p"
            End Select
        Else
            Select Case MaterialType
                Case MaterialType.Aluminum
                    value = "A"
                Case MaterialType.Plastics
                    value = "K"
                Case MaterialType.Wood
                    value = "H"
                Case MaterialType.WoodAluminum
                    value = "U"
                Case MaterialType.AluPlus
                    value = "P"
            End Select
        End If
        Return value
    End Function

    ''' <summary>
    ''' Gibt eine Zeichenfolge zurück, die diese <see cref="Material"/>-Instanz identifiziert.
    ''' </summary>
    ''' <returns>
    ''' Eine Zeichenfolge (<see cref="String"/>), welche die aktuelle <see cref="Material"/>-Instanz identifiziert.
    ''' </returns>
    Public Overloads Overrides Function ToString() As String
        Return ToString(False)
    End Function

    ''' <overloads>
    ''' Konvertiert den Wert dieser verwandten Instanz in eine Zeichenfolge eines bestimmten Formats
    ''' und unter Verwendung formatierungsspezifischer Informationen.
    ''' </overloads>
    ''' <param name="format">
    ''' Ein unterstützter Formatbezeichner.<br />
    ''' Gültige Werte sind:<br />
    ''' Null (<see langword="Nothing"/> in Visual Basic, 0 in C++), "L" und "l".
    ''' </param>
    ''' <summary>
    ''' Konvertiert den Wert dieser <see cref="Material"/>-Instanz in eine äquivalente Zeichenfolge im angegebenen Format
    ''' oder eine leere Zeichenfolge, falls es sich um <see cref="MaterialType.Unknown">MaterialType.Unknown</see> handelt.
    ''' </summary>
    ''' <returns>Die Zeichenfolgendarstellung des Werts dieser <see cref="Material"/>-Instanz, formatiert
    ''' durch <paramref name="format"/>.</returns>
    ''' <remarks>
    ''' format = Null oder Leerzeichenfolge: großgeschrieben ("A", "K", "H", "U", "P"); "L" oder "l": kleingeschrieben ("a", "k", "h", "u", "p").
    ''' </remarks>
    Public Overloads Function ToString(ByVal format As String) As String
        Return ToString(format, Nothing)
    End Function

    ''' <param name="format">
    ''' Ein unterstützter Formatbezeichner.<br />
    ''' Gültige Werte sind:<br />
    ''' Null (<see langword="Nothing"/> in Visual Basic, 0 in C++), "L", und "l".
    ''' </param>
    ''' <param name="formatProvider">Zu ignorieren.</param>
    ''' <overloads>
    ''' Konvertiert den Wert dieser verwandten Instanz in eine Zeichenfolge eines bestimmten Formats
    ''' und unter Verwendung formatierungsspezifischer Informationen.
    ''' </overloads>
    ''' <summary>
    ''' Konvertiert den Wert dieser <see cref="Material"/>-Instanz in eine äquivalente Zeichenfolge im angegebenen Format
    ''' oder eine leere Zeichenfolge, falls es sich um <see cref="MaterialType.Unknown">MaterialType.Unknown</see> handelt.
    ''' </summary>
    ''' <returns>Die Zeichenfolgendarstellung des Werts dieser <see cref="Material"/>-Instanz, formatiert
    ''' durch <paramref name="format"/>.</returns>
    ''' <remarks>
    ''' format = Null oder Leerzeichenfolge: großgeschrieben ("A", "K", "H", "U", "P"); "L" oder "l": kleingeschrieben ("a", "k", "h", "u", "p").
    ''' </remarks>
    Public Overloads Function ToString(ByVal format As String, ByVal formatProvider As IFormatProvider) As String Implements IFormattable.ToString
        ' Only "L" or "l" gives lowercase. Nothing, "" or any other format gives uppercase,
        ' and formatProvider is ignored.
        Return ToString(String.Equals("L", format, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <overloads>
    ''' Konvertiert eine Zeichenfolge in das entsprechende <see cref="Material"/>.
    ''' </overloads>
    ''' <param name="value"><see cref="String"/>, der umgesetzt werden soll.</param>
    ''' <param name="result">
    ''' Wenn die Methode erfolgreich zurückkehrt, enthält <paramref name="result"/> das
    ''' <see cref="Material"/>, das <paramref name="value"/> beschreibt.
    ''' </param>
    ''' <returns><c>true</c>, wenn <paramref name="value"/> erfolgreich umgewandelt wurde; andernfalls <c>false</c>.</returns>
    ''' <summary>
    ''' Versucht, die Umwandlung der angegebenen Zeichenfolge, die ein Material darstellt, in den
    ''' entsprechenden <see cref="Material"/> zu konvertieren.
    ''' </summary>
    ''' <remarks>
    ''' Der Vorgang gibt keine Ausnahme zurück, wenn <paramref name="value"/> nicht umgewandelt werden kann.
    ''' Vielmehr wird true oder false zurückgegeben,
    ''' um anzugeben, ob der Umwandlungsvorgang erfolgreich war. Diese Methode entspricht der <see cref="Parse(String)"/>
    ''' Methode, mit der Ausnahme, dass für <paramref name="value"/> = Null
    ''' keine Ausnahme ausgelöst wird.
    ''' </remarks>
    Public Shared Function TryParse(value As String, <System.Runtime.InteropServices.Out()> ByRef result As Material) As Boolean
        ' Returns False only for Nothing. Any other text succeeds, and unrecognised text gives
        ' a Material of MaterialType.Unknown. The letter must be the whole string, in either
        ' case, so "a" gives Aluminum but "Al" gives Unknown.
        result = Nothing
        If value IsNot Nothing Then
            Dim m As MaterialType = MaterialType.Unknown
            If value.Equals("A", StringComparison.OrdinalIgnoreCase) Then
                m = MaterialType.Aluminum
            ElseIf value.Equals("H", StringComparison.OrdinalIgnoreCase) Then
                m = m Or MaterialType.Wood
            ElseIf value.Equals("K", StringComparison.OrdinalIgnoreCase) Then
                m = m Or MaterialType.Plastics
            ElseIf value.Equals("U", StringComparison.OrdinalIgnoreCase) Then
                m = m Or MaterialType.WoodAluminum
            ElseIf value.Equals("P", StringComparison.OrdinalIgnoreCase) Then
                m = m Or MaterialType.AluPlus
            End If
            result = New Material(m)
            Return True
        End If
        Return False
    End Function

    ''' <overloads>Konvertiert eine Zeichenfolge in das entsprechende <see cref="Material"/>.</overloads>
    ''' <param name="value">Die zu konvertierende Zeichenfolge.</param>
    ''' <returns>Das entsprechende <see cref="Material"/>, der <paramref name="value"/> darstellt.</returns>
    ''' <summary>
    ''' Konvertiert die angegebene Zeichenfolge, die ein <see cref="Material"/> darstellt, in den entsprechenden Enumerationswert.
    ''' </summary>
    ''' <exception cref="ArgumentNullException"><paramref name="value"/> ist Null.</exception>
    Public Shared Function Parse(value As String) As Material

        If value Is Nothing Then
            Throw New ArgumentNullException(NameOf(value))
        End If

        ' Same mapping as TryParse: unrecognised text yields Unknown rather than an exception.
        ' Both letter lists must stay in step with ToString so that its output parses back.
        Dim m As MaterialType = MaterialType.Unknown
        If value.Equals("A", StringComparison.OrdinalIgnoreCase) Then
            m = MaterialType.Aluminum
        ElseIf value.Equals("H", StringComparison.OrdinalIgnoreCase) Then
            m = m Or MaterialType.Wood
        ElseIf value.Equals("K", StringComparison.OrdinalIgnoreCase) Then
            m = m Or MaterialType.Plastics
        ElseIf value.Equals("U", StringComparison.OrdinalIgnoreCase) Then
            m = m Or MaterialType.WoodAluminum
        ElseIf value.Equals("P", StringComparison.OrdinalIgnoreCase) Then
            m = m Or MaterialType.AluPlus
        End If
        Return New Material(m)
    End Function

    Public Shared Narrowing Operator CType(ByVal value As Material) As MaterialType
        ' A Nothing Material converts to MaterialType.Unknown instead of throwing.
        Dim Result As MaterialType = MaterialType.Unknown
        If value IsNot Nothing Then
            Result = value.MaterialType
        End If
        Return Result
    End Operator

    Public Shared Widening Operator CType(ByVal value As Material) As Char
        ' Yields the uppercase letter. Unknown gives the Null character, because ToString
        ' returns "" and GetChar maps an empty string to Null. A Nothing value throws
        ' ArgumentNullException.
        If value Is Nothing Then
            Throw New ArgumentNullException(NameOf(value))
        End If
        Return StringTools.GetChar(value.ToString())
    End Operator

    Public Shared Widening Operator CType(ByVal value As MaterialType) As Material
        ' Every conversion creates a new instance.
        Return New Material(value)
    End Operator

#End Region

End Class
