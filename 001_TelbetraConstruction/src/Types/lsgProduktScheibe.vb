' Holds a record of ten fixed-length text fields, a Single, six Short values, a three-element
' Short array and a nine-element array of lsgProduktVerbundElement, and turns it into a flat byte
' array and back. Serialize writes every member in declaration order into an ArchiveStream sized
' by SizeOf. Deserialize reads the members back in that same order through the public properties.
' SizeOf, Serialize, Deserialize and Clone must therefore list the same members in the same order.
' The text setters and array setters keep every field at its declared size, which keeps the byte
' layout stable.
Namespace Types
Public NotInheritable Class lsgProduktScheibe
    Implements ISimpleCloneable(Of lsgProduktScheibe), ITransformable

    ''' <summary>
    ''' Each FixedString gets its length here (20, 100, 150 or 2), and the setters reuse that
    ''' length, so these numbers set the width of each text field in the record.
    ''' </summary>
    Private m_sKey As Text.FixedString = New Text.FixedString(20)
    Private m_sBez As Text.FixedString = New Text.FixedString(100)
    Private m_sText As Text.FixedString = New Text.FixedString(150)
    Private m_sPreisGruppe As Text.FixedString = New Text.FixedString(20)
    Private m_sSkizze As Text.FixedString = New Text.FixedString(100)
    Private m_sFarbeKey As Text.FixedString = New Text.FixedString(20)
    Private m_sFarbeBez As Text.FixedString = New Text.FixedString(100)
    Private m_sFarbeText As Text.FixedString = New Text.FixedString(150)
    Private m_sFarbeRal As Text.FixedString = New Text.FixedString(20)
    Private m_sLage As Text.FixedString = New Text.FixedString(2)
    Private m_eDicke As Single 'Dicke
    Private m_iChanged As Int16 'Wurde das Produkt in seinen Grunddaten verändert? (Texte, Farbe, Lage, Struktur, Transparenz, Dekor)
    Private m_iArt As Int16
    ''' <summary>
    ''' The values named with b are stored as Int16, not Boolean, and travel through Serialize,
    ''' Deserialize and Clone like the other Short fields.
    ''' </summary>
    Private m_bGedreht As Int16
    Private m_bStrukturSzr As Int16
    Private m_bStrukturVerlaufBeliebig As Int16
    Private m_bTransparent As Int16
    ''' <summary>
    ''' The upper bound of 2 gives three elements, and the iRGB setter accepts only an array of
    ''' exactly three.
    ''' </summary>
    Private m_iRGB(2) As Int16
    ''' <summary>
    ''' The upper bound of 8 gives nine lsgProduktVerbundElement slots, and the tVbElement setter
    ''' accepts only a nine-element array.
    ''' </summary>
    Private m_tVbElement(8) As lsgProduktVerbundElement
    ''' <summary>
    ''' Only Version returns this value; Serialize does not write it, so the byte array carries no
    ''' version number.
    ''' </summary>
    Private Const s_Version As Integer = 1

    ''' <summary>
    ''' Runs Utility.Initialize on the color array (with 0S) and on the element array; Clone relies
    ''' on this constructor to create its target object.
    ''' </summary>
    Public Sub New()
        Utility.Initialize(iRGB, 0S)
        Utility.Initialize(tVbElement)
    End Sub

    ''' <summary>
    ''' Goes straight to Deserialize and skips the Utility.Initialize calls of the parameterless
    ''' constructor, so transformation must be in the layout that Serialize writes.
    ''' </summary>
    Public Sub New(ByVal transformation() As Byte)
        Deserialize(transformation)
    End Sub

    Public Property sKey() As Text.FixedString
        Get
            ' Returns the stored instance itself, not a copy, so a caller holding it has the same
            ' object that this record serializes.
            Return m_sKey
        End Get
        Set(ByVal value As Text.FixedString)
            ' Nothing is rejected; otherwise the value is copied into a new FixedString that keeps
            ' this field's own length of 20, whatever the length of value. Every text property
            ' below follows the same pattern.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKey = New Text.FixedString(m_sKey.Length, value)
        End Set
    End Property

    Public Property sBez() As Text.FixedString
        Get
            Return m_sBez
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBez = New Text.FixedString(m_sBez.Length, value)
        End Set
    End Property

    Public Property sText() As Text.FixedString
        Get
            Return m_sText
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sText = New Text.FixedString(m_sText.Length, value)
        End Set
    End Property

    Public Property sPreisGruppe() As Text.FixedString
        Get
            Return m_sPreisGruppe
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sPreisGruppe = New Text.FixedString(m_sPreisGruppe.Length, value)
        End Set
    End Property

    Public Property sSkizze() As Text.FixedString
        Get
            Return m_sSkizze
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sSkizze = New Text.FixedString(m_sSkizze.Length, value)
        End Set
    End Property

    Public Property sFarbeKey() As Text.FixedString
        Get
            Return m_sFarbeKey
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sFarbeKey = New Text.FixedString(m_sFarbeKey.Length, value)
        End Set
    End Property

    Public Property sFarbeBez() As Text.FixedString
        Get
            Return m_sFarbeBez
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sFarbeBez = New Text.FixedString(m_sFarbeBez.Length, value)
        End Set
    End Property

    Public Property sFarbeText() As Text.FixedString
        Get
            Return m_sFarbeText
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sFarbeText = New Text.FixedString(m_sFarbeText.Length, value)
        End Set
    End Property

    Public Property sFarbeRal() As Text.FixedString
        Get
            Return m_sFarbeRal
        End Get
        Set(ByVal value As Text.FixedString)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sFarbeRal = New Text.FixedString(m_sFarbeRal.Length, value)
        End Set
    End Property

    Public Property sLage() As Text.FixedString
        Get
            Return m_sLage
        End Get
        Set(ByVal value As Text.FixedString)
            ' sLage was created with length 2, so any assigned value is placed into a FixedString
            ' of length 2.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sLage = New Text.FixedString(m_sLage.Length, value)
        End Set
    End Property

    Public Property eDicke() As Single
        Get
            Return m_eDicke
        End Get
        Set(ByVal value As Single)
            m_eDicke = value
        End Set
    End Property

    Public Property iChanged() As Short
        Get
            Return m_iChanged
        End Get
        Set(ByVal value As Short)
            m_iChanged = value
        End Set
    End Property

    Public Property iArt() As Short
        Get
            Return m_iArt
        End Get
        Set(ByVal value As Short)
            m_iArt = value
        End Set
    End Property

    Public Property bGedreht() As Short
        Get
            Return m_bGedreht
        End Get
        Set(ByVal value As Short)
            m_bGedreht = value
        End Set
    End Property

    Public Property bStrukturSzr() As Short
        Get
            Return m_bStrukturSzr
        End Get
        Set(ByVal value As Short)
            m_bStrukturSzr = value
        End Set
    End Property

    Public Property bStrukturVerlaufBeliebig() As Short
        Get
            Return m_bStrukturVerlaufBeliebig
        End Get
        Set(ByVal value As Short)
            m_bStrukturVerlaufBeliebig = value
        End Set
    End Property

    Public Property bTransparent() As Short
        Get
            Return m_bTransparent
        End Get
        Set(ByVal value As Short)
            m_bTransparent = value
        End Set
    End Property

    Public Property iRGB() As Short()
        Get
            ' Returns the internal array, so callers can change single elements in place without
            ' passing the setter's length check.
            Return m_iRGB
        End Get
        Set(ByVal value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' The length is fixed at three; a four-element array, for example, throws
            ' ArgumentOutOfRangeException and leaves the current values unchanged.
            If m_iRGB.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            ' Copies the elements into the existing array instead of replacing it, so any
            ' reference obtained earlier from the getter stays valid.
            Array.Copy(value, m_iRGB, value.Length)
        End Set
    End Property

    Public Property tVbElement() As lsgProduktVerbundElement()
        Get
            Return m_tVbElement
        End Get
        Set(ByVal value As lsgProduktVerbundElement())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_tVbElement.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            ' Array.Copy on a reference-type array copies the element references, so the caller's
            ' array and this record then share the same lsgProduktVerbundElement objects.
            Array.Copy(value, m_tVbElement, value.Length)
        End Set
    End Property

    Public ReadOnly Property Version() As Integer Implements ITransformable.Version
        Get
            Return s_Version
        End Get
    End Property

    Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
        Dim stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(transformation)
        Try
            ' Members are passed as properties, not fields. When a property goes to a ByRef
            ' parameter, VB writes the result back through the setter, so the null and length
            ' checks also apply to values read from the stream.
            Utility.Deserialize(stream, sKey)
            Utility.Deserialize(stream, sBez)
            Utility.Deserialize(stream, sText)
            Utility.Deserialize(stream, sPreisGruppe)
            Utility.Deserialize(stream, sSkizze)
            Utility.Deserialize(stream, sFarbeKey)
            Utility.Deserialize(stream, sFarbeBez)
            Utility.Deserialize(stream, sFarbeText)
            Utility.Deserialize(stream, sFarbeRal)
            Utility.Deserialize(stream, sLage)
            ' eDicke comes right after the ten text fields. Moving a line here without moving the
            ' matching line in Serialize would shift every value after it.
            Utility.Deserialize(stream, eDicke)
            Utility.Deserialize(stream, iChanged)
            Utility.Deserialize(stream, iArt)
            Utility.Deserialize(stream, bGedreht)
            Utility.Deserialize(stream, bStrukturSzr)
            Utility.Deserialize(stream, bStrukturVerlaufBeliebig)
            Utility.Deserialize(stream, bTransparent)
            Utility.Deserialize(stream, iRGB)
            Utility.Deserialize(stream, tVbElement)
        Finally
            ' Runs whether reading succeeds or throws, so the stream is closed either way; after
            ' an exception, members read before the failure keep their new values.
            stream.Flush()
            stream.Close()
        End Try
    End Sub

    Public Function Clone() As lsgProduktScheibe Implements ISimpleCloneable(Of lsgProduktScheibe).Clone
        ' Building the target with New() means its arrays already exist, which the Array.Copy and
        ' Utility.Clone calls below need.
        Dim result As lsgProduktScheibe = New lsgProduktScheibe()
        ' Each text is cloned and then passed through the setter, which wraps it in a new
        ' FixedString of the target field's length.
        result.sKey = sKey.Clone
        result.sBez = sBez.Clone
        result.sText = sText.Clone
        result.sPreisGruppe = sPreisGruppe.Clone
        result.sSkizze = sSkizze.Clone
        result.sFarbeKey = sFarbeKey.Clone
        result.sFarbeBez = sFarbeBez.Clone
        result.sFarbeText = sFarbeText.Clone
        result.sFarbeRal = sFarbeRal.Clone
        result.sLage = sLage.Clone
        result.eDicke = eDicke
        result.iChanged = iChanged
        result.iArt = iArt
        result.bGedreht = bGedreht
        result.bStrukturSzr = bStrukturSzr
        result.bStrukturVerlaufBeliebig = bStrukturVerlaufBeliebig
        result.bTransparent = bTransparent
        ' Short values are copied by value, so the clone's color array does not depend on this
        ' one.
        Array.Copy(iRGB, result.iRGB, iRGB.Length)
        ' Fills the clone's existing nine-element array from this one; Utility.Clone decides how
        ' deep the copy goes.
        Utility.Clone(tVbElement, result.tVbElement)
        Return result
    End Function

    Public Function SizeOf() As Integer Implements ITransformable.SizeOf
        ' Sums the sizes of exactly the members Serialize writes. Serialize passes this total to
        ' the ArchiveStream constructor, so a member added to one method but not the other makes
        ' the two disagree.
        Return 0 + Utility.SizeOf(sKey) + Utility.SizeOf(sBez) + Utility.SizeOf(sText) + Utility.SizeOf(sPreisGruppe) +
        Utility.SizeOf(sSkizze) + Utility.SizeOf(sFarbeKey) + Utility.SizeOf(sFarbeBez) + Utility.SizeOf(sFarbeText) +
        Utility.SizeOf(sFarbeRal) + Utility.SizeOf(sLage) + Utility.SizeOf(eDicke) + Utility.SizeOf(iChanged) + Utility.SizeOf(iArt) +
        Utility.SizeOf(bGedreht) + Utility.SizeOf(bStrukturSzr) + Utility.SizeOf(bStrukturVerlaufBeliebig) + Utility.SizeOf(bTransparent) +
        Utility.SizeOf(iRGB) + Utility.SizeOf(tVbElement)
    End Function

    Public Function Serialize() As Byte() Implements ITransformable.Serialize
        ' The stream is sized from SizeOf before anything is written.
        Dim stream As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf)
        Dim result() As Byte = Nothing
        Try
            stream.WriteBytes(Utility.Serialize(sKey))
            stream.WriteBytes(Utility.Serialize(sBez))
            stream.WriteBytes(Utility.Serialize(sText))
            stream.WriteBytes(Utility.Serialize(sPreisGruppe))
            stream.WriteBytes(Utility.Serialize(sSkizze))
            stream.WriteBytes(Utility.Serialize(sFarbeKey))
            stream.WriteBytes(Utility.Serialize(sFarbeBez))
            stream.WriteBytes(Utility.Serialize(sFarbeText))
            stream.WriteBytes(Utility.Serialize(sFarbeRal))
            stream.WriteBytes(Utility.Serialize(sLage))
            stream.WriteBytes(Utility.Serialize(eDicke))
            stream.WriteBytes(Utility.Serialize(iChanged))
            stream.WriteBytes(Utility.Serialize(iArt))
            stream.WriteBytes(Utility.Serialize(bGedreht))
            stream.WriteBytes(Utility.Serialize(bStrukturSzr))
            stream.WriteBytes(Utility.Serialize(bStrukturVerlaufBeliebig))
            stream.WriteBytes(Utility.Serialize(bTransparent))
            stream.WriteBytes(Utility.Serialize(iRGB))
            stream.WriteBytes(Utility.Serialize(tVbElement))
            ' Reached only after all nineteen members are written; if any write throws, the
            ' exception leaves the method and no array is returned.
            result = stream.ToArray
        Finally
            ' Flush and Close run on both the success and the failure path.
            stream.Flush()
            stream.Close()
        End Try
        Return result
    End Function
End Class
End Namespace
