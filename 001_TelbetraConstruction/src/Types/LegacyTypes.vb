' Defines mutable record classes with deep-copy cloning and, for the classes implementing
' ITransformable, a byte encoding built field by field. Objects nest: schnitteglas wraps one
' schnitte1, schnitte holds an array of four, and Sandwichdaten owns a FuellungsEingabe, a
' SandwichVergleich and an eleven-row Sandwichzeile table. In each transformable class, Serialize,
' Deserialize and SizeOf walk the same fields in the same order, so all three must be changed
' together. Setters for object members refuse Nothing, and array setters copy into the existing
' array, so these members stay non-null and the arrays keep their declared length.
Imports Telbetra.Framework.IO

Imports bsf = Telbetra.Construction.Text.FixedString
Imports C = Telbetra.Construction.Utility

Namespace Types

    ''' <summary>
    ''' Wraps a single schnitte1. The field starts as a new instance and the setter refuses Nothing,
    ''' so seite is never Nothing.
    ''' </summary>
    <CLSCompliant(False)>
    Public NotInheritable Class schnitteglas
        Implements ISimpleCloneable(Of schnitteglas)

        '---
        '--- Felder
        '---
        Private m_seite As New schnitte1
        '---
        '--- Eigenschaften
        '---
        Public Property seite() As schnitte1
            Get
                ' Returns the held instance itself, so a caller that edits it through this getter
                ' edits this object.
                Return m_seite
            End Get
            Set(ByVal value As schnitte1)
                ' Clone calls seite.Clone, so letting Nothing in here would make a later Clone
                ' fail instead of this assignment.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Keeps the caller's reference as it is, so that caller and this object share one
                ' schnitte1 from now on.
                m_seite = value
            End Set
        End Property
        '---
        '--- IClonable
        '---
        Public Function Clone() As schnitteglas Implements ISimpleCloneable(Of schnitteglas).Clone
            ' Cloning the side as well means the copy and the original share no schnitte1.
            Return New schnitteglas With {.seite = Me.seite.Clone}
        End Function

    End Class

    ''' <summary>
    ''' Plain holder of two Single values, four Short values and one Char, with no checks in any
    ''' setter. All seven are value types, so copying them one by one gives a fully independent
    ''' object.
    ''' </summary>
    <CLSCompliant(False)>
    Public NotInheritable Class schnitte1
        Implements ISimpleCloneable(Of schnitte1)

        '---
        '--- Felder
        '---
        Private m_xs As Single                  'Koordinate X der Schnittseite
        Private m_ys As Single                  'Koordinate Y der Schnittseite
        Private m_vb As Short                   'Koordinate Y der Verbraucherbreite
        Private m_vbfeld As Char                'Kennzeichen Verbraucher-Schnitt
        Private m_sperre As Short             'Kennzeichen für Schnittverbräuche
        Private m_iVbNr As Short                'Nummer des Verbrauches
        Private m_iSprLage As Short             'Spiegellage des Schnitts
        '---
        '--- Eigenschaften
        '---
        Public Property xs() As Single
            Get
                Return m_xs
            End Get
            Set(ByVal value As Single)
                m_xs = value
            End Set
        End Property
        Public Property ys() As Single
            Get
                Return m_ys
            End Get
            Set(ByVal value As Single)
                m_ys = value
            End Set
        End Property
        Public Property vb() As Short
            Get
                Return m_vb
            End Get
            Set(ByVal value As Short)
                m_vb = value
            End Set
        End Property
        Public Property vbfeld() As Char
            Get
                Return m_vbfeld
            End Get
            Set(ByVal value As Char)
                m_vbfeld = value
            End Set
        End Property
        Public Property sperre() As Short
            Get
                Return m_sperre
            End Get
            Set(ByVal value As Short)
                m_sperre = value
            End Set
        End Property
        Public Property iVbNr() As Short
            Get
                Return m_iVbNr
            End Get
            Set(ByVal value As Short)
                m_iVbNr = value
            End Set
        End Property
        Public Property iSprLage() As Short
            Get
                Return m_iSprLage
            End Get
            Set(ByVal value As Short)
                m_iSprLage = value
            End Set
        End Property
        '---
        '--- IClonable
        '---
        Public Function Clone() As schnitte1 Implements ISimpleCloneable(Of schnitte1).Clone
            ' Lists all seven fields. A field added to the class must also be added here, or its
            ' clone will keep the type's default value.
            Return New schnitte1 With {.xs = Me.xs, .ys = Me.ys, .vb = Me.vb, .vbfeld = Me.vbfeld, .sperre = Me.sperre, .iVbNr = Me.iVbNr, .iSprLage = Me.iSprLage}
        End Function

    End Class

    ''' <summary>
    ''' Holds a fixed array of four schnitte1 entries, with indexes 0 to 3.
    ''' </summary>
    <CLSCompliant(False)>
    Public NotInheritable Class schnitte
        Implements ISimpleCloneable(Of schnitte)

        ''' <summary>
        ''' An upper bound of 3 gives four elements. The setter compares against this length, and
        ''' Clone relies on both arrays having it.
        ''' </summary>
        Private m_seite(3) As schnitte1

        Public Sub New()
            ' Runs for every instance made with New(), including the one that Clone creates,
            ' before the array can be read.
            C.Initialize(seite)
        End Sub
        '---
        '--- Eigenschaften
        '---
        Public Property seite() As schnitte1()
            Get
                ' Hands out the internal array itself, so callers can replace or edit its slots
                ' directly, bypassing the setter's checks.
                Return m_seite
            End Get
            Set(ByVal value As schnitte1())
                ' The Nothing test must come first, because reading value.Length on Nothing would
                ' throw before the length check could run.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf m_seite.Length <> value.Length Then
                    ' Any length other than four is refused, so the array never changes size. For
                    ' example, a five-element array throws here.
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copies element references into the existing array instead of adopting value.
                ' Later slot changes in value do not reach this object, but the schnitte1 objects
                ' themselves are shared.
                Array.Copy(value, m_seite, value.Length)
            End Set
        End Property
        '---
        '--- IClonable
        '---
        Public Function Clone() As schnitte Implements ISimpleCloneable(Of schnitte).Clone
            ' Starts from a fresh instance so that the copy owns its own four-element array, which
            ' C.Clone then receives together with this one.
            Dim tCopy As New schnitte
            C.Clone(seite, tCopy.seite)
            Return tCopy
        End Function
    End Class

    ''' <summary>
    ''' Aggregates two Single values, two Char values, three Short values, a FuellungsEingabe, a
    ''' bsf, a SandwichVergleich and an eleven-row Sandwichzeile table. Besides cloning, it converts
    ''' itself to and from bytes.
    ''' </summary>
    <CLSCompliant(False)>
    Public NotInheritable Class Sandwichdaten
        Implements ISimpleCloneable(Of Sandwichdaten), _
                   ITransformable

#Region " Private members "

        '---
        '--- Felder
        '---
        Private m_eUgWert As Single
        Private m_ePsiWert As Single
        Private m_sFuellkz As Char
        Private m_tFuEin As New FuellungsEingabe
        ''' <summary>
        ''' The sBermodjn setter passes this object's Length along when it rebuilds from a new
        ''' value, so this first instance sets the width for the life of the object.
        ''' </summary>
        Private m_sBermodjn As New bsf(3)
        Private m_tVergleich As New SandwichVergleich
        Private m_sSortkz As Char
        Private m_iRabstufe As Short
        Private m_iGesDicke As Short
        Private m_iAnzTab As Short
        ''' <summary>
        ''' An upper bound of 10 gives eleven rows. iAnzTab is stored separately, and no code here
        ''' ties it to the array length.
        ''' </summary>
        Private m_tTabelle(10) As Sandwichzeile

        '---
        '--- Konstanten
        '---
        Private Const s_Version As Integer = 1

        Public Sub New()
            ' Only this parameterless constructor passes the table to C.Initialize. The byte
            ' constructor relies on Deserialize instead.
            C.Initialize(tTabelle)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Field initializers have already run before this body, so Deserialize starts from
            ' fresh member objects and the eleven-slot table before it fills them from the bytes.
            Deserialize(transformation)
        End Sub

#End Region

#Region " Public members "
        '---
        '--- Eigenschaften
        '---
        Public Property eUgWert() As Single
            Get
                Return m_eUgWert
            End Get
            Set(ByVal value As Single)
                m_eUgWert = value
            End Set
        End Property
        Public Property ePsiWert() As Single
            Get
                Return m_ePsiWert
            End Get
            Set(ByVal value As Single)
                m_ePsiWert = value
            End Set
        End Property
        Public Property sFuellkz() As Char
            Get
                Return m_sFuellkz
            End Get
            Set(ByVal value As Char)
                m_sFuellkz = value
            End Set
        End Property
        Public Property tFuEin() As FuellungsEingabe
            Get
                Return m_tFuEin
            End Get
            Set(ByVal value As FuellungsEingabe)
                ' Clone calls tFuEin.Clone, so refusing Nothing here keeps that call from failing
                ' later.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_tFuEin = value
            End Set
        End Property
        Public Property sBermodjn() As bsf
            Get
                Return m_sBermodjn
            End Get
            Set(ByVal value As bsf)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Rebuilds from value, using this field's current Length as the first argument,
                ' and stores the new object rather than value itself.
                m_sBermodjn = New bsf(m_sBermodjn.Length, value)
            End Set
        End Property
        Public Property tVergleich() As SandwichVergleich
            Get
                Return m_tVergleich
            End Get
            Set(ByVal value As SandwichVergleich)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Stored by reference, unlike sBermodjn, so the caller's instance becomes shared
                ' with this object.
                m_tVergleich = value
            End Set
        End Property
        Public Property sSortkz() As Char
            Get
                Return m_sSortkz
            End Get
            Set(ByVal value As Char)
                m_sSortkz = value
            End Set
        End Property
        Public Property iRabstufe() As Short
            Get
                Return m_iRabstufe
            End Get
            Set(ByVal value As Short)
                m_iRabstufe = value
            End Set
        End Property
        Public Property iGesDicke() As Short
            Get
                Return m_iGesDicke
            End Get
            Set(ByVal value As Short)
                m_iGesDicke = value
            End Set
        End Property
        Public Property iAnzTab() As Short
            Get
                Return m_iAnzTab
            End Get
            Set(ByVal value As Short)
                m_iAnzTab = value
            End Set
        End Property
        Public Property tTabelle() As Sandwichzeile()
            Get
                ' Returns the internal array, so rows can be swapped or edited in place without
                ' the setter's checks.
                Return m_tTabelle
            End Get
            Set(ByVal value As Sandwichzeile())
                ' The Nothing test precedes the length test, because value.Length would throw on
                ' Nothing.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf m_tTabelle.Length <> value.Length Then
                    ' Only an eleven-element array is accepted, so the table never changes size.
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Copies row references into the existing array, so the Sandwichzeile objects are
                ' shared with the caller's array, but the array itself is not.
                Array.Copy(value, m_tTabelle, value.Length)
            End Set
        End Property

#End Region

#Region " Private members "

#End Region

#Region " ITransformable "

        '---
        '--- Eigenschaften
        '---

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                ' Serialize writes only field data, so this number is reported through the
                ' property and is not part of the byte layout.
                Return s_Version
            End Get
        End Property

        '---
        '--- Methoden
        '---
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim tStream As New ArchiveStream(transformation)

            Try
                ' Fields are taken in exactly the order Serialize writes them. Reordering, adding
                ' or removing one here without the same change in Serialize and SizeOf misaligns
                ' every field that follows.
                C.Deserialize(tStream, eUgWert)
                C.Deserialize(tStream, ePsiWert)
                C.Deserialize(tStream, sFuellkz)
                C.Deserialize(tStream, tFuEin)
                C.Deserialize(tStream, sBermodjn)
                C.Deserialize(tStream, tVergleich)
                C.Deserialize(tStream, sSortkz)
                C.Deserialize(tStream, iRabstufe)
                C.Deserialize(tStream, iGesDicke)
                C.Deserialize(tStream, iAnzTab)
                C.Deserialize(tStream, tTabelle)
            Finally
                ' Flush and Close run whether or not a read throws. An exception still propagates
                ' to the caller, and out of New when this is called from the byte constructor.
                tStream.Flush()
                tStream.Close()
            End Try
        End Sub

        '---
        '--- ISimpleCloneable members
        '---
        Public Function Clone() As Sandwichdaten Implements ISimpleCloneable(Of Sandwichdaten).Clone
            ' A fresh instance supplies its own initialized table and member objects. Its scalar
            ' fields are then overwritten and its object members replaced by clones.
            Dim tCopy As New Sandwichdaten

            tCopy.eUgWert = Me.eUgWert
            tCopy.ePsiWert = Me.ePsiWert
            tCopy.sFuellkz = Me.sFuellkz
            ' Each object member is cloned so the copy can be edited without touching this
            ' instance. The sBermodjn setter then rebuilds its clone once more at the stored
            ' width.
            tCopy.tFuEin = Me.tFuEin.Clone
            tCopy.sBermodjn = Me.sBermodjn.Clone
            tCopy.tVergleich = Me.tVergleich.Clone
            tCopy.sSortkz = Me.sSortkz
            tCopy.iRabstufe = Me.iRabstufe
            tCopy.iGesDicke = Me.iGesDicke
            tCopy.iAnzTab = Me.iAnzTab
            ' The copy's own array is the target here, instead of an assignment through the
            ' tTabelle setter, whose Array.Copy would only share the row objects.
            C.Clone(Me.tTabelle, tCopy.tTabelle)

            Return tCopy
        End Function

        '---
        '--- ITransformable shadows
        '---
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Adds up each field's contribution in the same order Serialize writes them. Serialize
            ' passes this total when it creates its stream, so a field that is written there but
            ' missing here makes the two disagree.
            Dim iSize As Integer = 0

            iSize += C.SizeOf(eUgWert)
            iSize += C.SizeOf(ePsiWert)
            iSize += C.SizeOf(sFuellkz)
            iSize += C.SizeOf(tFuEin)
            iSize += C.SizeOf(sBermodjn)
            iSize += C.SizeOf(tVergleich)
            iSize += C.SizeOf(sSortkz)
            iSize += C.SizeOf(iRabstufe)
            iSize += C.SizeOf(iGesDicke)
            iSize += C.SizeOf(iAnzTab)
            iSize += C.SizeOf(tTabelle)

            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created from SizeOf's total, which assumes SizeOf covers exactly the
            ' fields written below.
            Dim tStream As New ArchiveStream(SizeOf)
            Dim bytes As Byte() = Nothing

            Try
                ' The write order defines the byte layout that Deserialize reads back: eUgWert
                ' comes first and the table comes last.
                tStream.WriteBytes(C.Serialize(eUgWert))
                tStream.WriteBytes(C.Serialize(ePsiWert))
                tStream.WriteBytes(C.Serialize(sFuellkz))
                tStream.WriteBytes(C.Serialize(tFuEin))
                tStream.WriteBytes(C.Serialize(sBermodjn))
                tStream.WriteBytes(C.Serialize(tVergleich))
                tStream.WriteBytes(C.Serialize(sSortkz))
                tStream.WriteBytes(C.Serialize(iRabstufe))
                tStream.WriteBytes(C.Serialize(iGesDicke))
                tStream.WriteBytes(C.Serialize(iAnzTab))
                tStream.WriteBytes(C.Serialize(tTabelle))
                ' Taken inside Try, so bytes is set before Close runs. If any write throws,
                ' control leaves before Return and no partial array is returned.
                bytes = tStream.ToArray
            Finally
                tStream.Flush()
                tStream.Close()
            End Try

            Return bytes
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Pairs two bsf fields and compares by value. Equals, = and &lt;&gt; treat two instances as
    ''' equal when both fields are equal.
    ''' </summary>
    <CLSCompliant(False)>
    Public NotInheritable Class SandwichVergleich
        Implements ISimpleCloneable(Of SandwichVergleich), _
                   ITransformable, _
                   IEquatable(Of SandwichVergleich)

#Region " Private members "

        '---
        '--- Felder
        '---
        Private m_sText As New bsf(30)
        ''' <summary>
        ''' Both widths are set here, and the setters keep them by rebuilding any assigned value
        ''' with the field's current Length.
        ''' </summary>
        Private m_sSkizze As New bsf(5)

        Public Shared Operator =(ByVal left As SandwichVergleich, _
                                 ByVal right As SandwichVergleich) _
               As Boolean

            Dim bEqual As Boolean = False

            ' Two Nothing operands are equal, and a Nothing on the left alone gives False.
            ' Otherwise Equals decides, and Equals gives False for a Nothing on the right.
            If Not ReferenceEquals(left, Nothing) Then
                bEqual = left.Equals(right)
            Else
                bEqual = ReferenceEquals(right, Nothing)
            End If

            Return bEqual
        End Operator

        Public Shared Operator <>(ByVal left As SandwichVergleich, _
                                  ByVal right As SandwichVergleich) _
               As Boolean

            Dim bNotEqual As Boolean = False

            ' Always the opposite of =, including when either side is Nothing.
            If Not ReferenceEquals(left, Nothing) Then
                bNotEqual = Not left.Equals(right)
            Else
                bNotEqual = Not ReferenceEquals(right, Nothing)
            End If

            Return bNotEqual
        End Operator

        '---
        '--- Konstanten
        '---
        Private Const s_Version As Integer = 1

        Public Sub New()
            '--- Default constructor
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Field initializers have already created both bsf fields before Deserialize fills
            ' them from the bytes.
            Deserialize(transformation)
        End Sub

#End Region

#Region " Public members "

        '---
        '--- Eigenschaften
        '---
        Public Property sText() As bsf
            Get
                Return m_sText
            End Get
            Set(ByVal value As bsf)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Rebuilt with the field's existing Length as the width argument instead of the
                ' source's, and the new object, not value, is stored.
                m_sText = New bsf(m_sText.Length, value)
            End Set
        End Property
        Public Property sSkizze() As bsf
            Get
                Return m_sSkizze
            End Get
            Set(ByVal value As bsf)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Rebuilt the same way as in the sText setter, so the width is taken from the
                ' current field.
                m_sSkizze = New bsf(m_sSkizze.Length, value)
            End Set
        End Property

#End Region

#Region " Private members "

#End Region

#Region " ITransformable "

        '---
        '--- Eigenschaften
        '---

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        '---
        '--- Methoden
        '---
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim tStream As New ArchiveStream(transformation)

            Try
                ' Reads sText before sSkizze, matching the write order in Serialize and the
                ' summing order in SizeOf.
                C.Deserialize(tStream, sText)
                C.Deserialize(tStream, sSkizze)
            Finally
                tStream.Flush()
                tStream.Close()
            End Try
        End Sub

        '---
        '--- ISimpleCloneable members
        '---
        Public Function Clone() As SandwichVergleich Implements ISimpleCloneable(Of SandwichVergleich).Clone
            ' Clones both fields, and the setters then rebuild each clone again, so the copy holds
            ' no bsf object of the original.
            Return New SandwichVergleich With {.sText = Me.sText.Clone, _
                                               .sSkizze = Me.sSkizze.Clone}
        End Function

        '---
        '--- ITransformable shadows
        '---
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim iSize As Integer = 0

            ' The total covers both fields and is passed to the stream created in Serialize.
            iSize += C.SizeOf(sText)
            iSize += C.SizeOf(sSkizze)

            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim tStream As New ArchiveStream(SizeOf)
            Dim bytes As Byte() = Nothing

            Try
                ' sText is written first and sSkizze second, which is the order Deserialize
                ' expects.
                tStream.WriteBytes(C.Serialize(sText))
                tStream.WriteBytes(C.Serialize(sSkizze))
                bytes = tStream.ToArray
            Finally
                tStream.Flush()
                tStream.Close()
            End Try

            Return bytes
        End Function

        '---
        '--- Override
        '---
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim bEqual As Boolean = False

            ' Requires the exact runtime type. Because the class is NotInheritable, this works
            ' like a type test, and Nothing or any other type gives False without attempting the
            ' cast.
            If Not ReferenceEquals(obj, Nothing) AndAlso _
               Me.GetType().Equals(obj.GetType) Then
                bEqual = Me.Equals(DirectCast(obj, SandwichVergleich))
            End If

            Return bEqual
        End Function

        '---
        '--- IEquatable
        '---
        Public Overloads Function Equals(ByVal other As SandwichVergleich) As Boolean Implements IEquatable(Of SandwichVergleich).Equals
            Dim bEqual As Boolean = False

            If Not ReferenceEquals(other, Nothing) Then
                ' The same reference is equal at once, without comparing fields.
                If ReferenceEquals(other, Me) Then
                    bEqual = True
                ElseIf Me.sText.Equals(other.sText) And Me.sSkizze.Equals(other.sSkizze) Then
                    bEqual = True
                End If
            End If

            Return bEqual
        End Function

#End Region

    End Class

    ''' <summary>
    ''' One table row with a bsf field, three Short values, two Integer values, a Char and a Single.
    ''' It is cloned, encoded and compared by value over all eight fields.
    ''' </summary>
    <CLSCompliant(False)> _
    Public NotInheritable Class Sandwichzeile
        Implements ISimpleCloneable(Of Sandwichzeile), _
                   ITransformable, _
                   IEquatable(Of Sandwichzeile)

#Region " Private members "

        '---
        '--- Felder
        '---
        Private m_sArtikelNr As New bsf(20)
        Private m_iStueck As Short
        Private m_iDicke As Short
        Private m_lHoehe As Integer
        Private m_lBreite As Integer
        Private m_iDeckBreite As Short
        Private m_sVerlauf As Char
        Private m_ePreis As Single

        Public Shared Operator =(ByVal left As Sandwichzeile, _
                                 ByVal right As Sandwichzeile) _
               As Boolean

            Dim bEqual As Boolean = False

            ' Two Nothing operands are equal, and a Nothing on the left alone gives False.
            ' Otherwise Equals decides.
            If Not ReferenceEquals(left, Nothing) Then
                bEqual = left.Equals(right)
            Else
                bEqual = ReferenceEquals(right, Nothing)
            End If

            Return bEqual
        End Operator

        Public Shared Operator <>(ByVal left As Sandwichzeile, _
                                  ByVal right As Sandwichzeile) _
               As Boolean

            Dim bNotEqual As Boolean = False

            ' Always the opposite of =, including when either side is Nothing.
            If Not ReferenceEquals(left, Nothing) Then
                bNotEqual = Not left.Equals(right)
            Else
                bNotEqual = Not ReferenceEquals(right, Nothing)
            End If

            Return bNotEqual
        End Operator

        '---
        '--- Konstanten
        '---
        Private Const s_Version As Integer = 1

        Public Sub New()
            '--- Default constructor
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Field initializers have already created sArtikelNr before Deserialize fills the
            ' fields from the bytes.
            Deserialize(transformation)
        End Sub

#End Region

#Region " Public members "

        '---
        '--- Eigenschaften
        '---
        Public Property sArtikelNr() As bsf
            Get
                Return m_sArtikelNr
            End Get
            Set(ByVal value As bsf)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Rebuilt with the existing Length as the width argument, and the new object
                ' rather than value is stored.
                m_sArtikelNr = New bsf(m_sArtikelNr.Length, value)
            End Set
        End Property
        Public Property iStueck() As Short
            Get
                Return m_iStueck
            End Get
            Set(ByVal value As Short)
                m_iStueck = value
            End Set
        End Property
        Public Property iDicke() As Short
            Get
                Return m_iDicke
            End Get
            Set(ByVal value As Short)
                m_iDicke = value
            End Set
        End Property
        Public Property lHoehe() As Integer
            Get
                Return m_lHoehe
            End Get
            Set(ByVal value As Integer)
                m_lHoehe = value
            End Set
        End Property
        Public Property lBreite() As Integer
            Get
                Return m_lBreite
            End Get
            Set(ByVal value As Integer)
                m_lBreite = value
            End Set
        End Property
        Public Property iDeckBreite() As Short
            Get
                Return m_iDeckBreite
            End Get
            Set(ByVal value As Short)
                m_iDeckBreite = value
            End Set
        End Property
        Public Property sVerlauf() As Char
            Get
                Return m_sVerlauf
            End Get
            Set(ByVal value As Char)
                m_sVerlauf = value
            End Set
        End Property
        Public Property ePreis() As Single
            Get
                Return m_ePreis
            End Get
            Set(ByVal value As Single)
                m_ePreis = value
            End Set
        End Property

#End Region

#Region " Private members "

#End Region

#Region " ITransformable "

        '---
        '--- Eigenschaften
        '---

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        '---
        '--- Methoden
        '---
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim tStream As New ArchiveStream(transformation)

            Try
                ' The read order must match Serialize exactly: sArtikelNr first and ePreis last.
                C.Deserialize(tStream, sArtikelNr)
                C.Deserialize(tStream, iStueck)
                C.Deserialize(tStream, iDicke)
                C.Deserialize(tStream, lHoehe)
                C.Deserialize(tStream, lBreite)
                C.Deserialize(tStream, iDeckBreite)
                C.Deserialize(tStream, sVerlauf)
                C.Deserialize(tStream, ePreis)
            Finally
                tStream.Flush()
                tStream.Close()
            End Try
        End Sub

        '---
        '--- ISimpleCloneable members
        '---
        Public Function Clone() As Sandwichzeile Implements ISimpleCloneable(Of Sandwichzeile).Clone
            ' Clones sArtikelNr and copies the seven value-type fields, so the new row shares no
            ' mutable object with this one.
            Return New Sandwichzeile With {.sArtikelNr = Me.sArtikelNr.Clone, _
                                           .iStueck = Me.iStueck, _
                                           .iDicke = Me.iDicke, _
                                           .lHoehe = Me.lHoehe, _
                                           .lBreite = Me.lBreite, _
                                           .iDeckBreite = Me.iDeckBreite, _
                                           .sVerlauf = Me.sVerlauf, _
                                           .ePreis = Me.ePreis}
        End Function

        '---
        '--- ITransformable shadows
        '---
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim iSize As Integer = 0

            ' Sums all eight fields in write order. Serialize passes the total to the stream it
            ' creates.
            iSize += C.SizeOf(sArtikelNr)
            iSize += C.SizeOf(iStueck)
            iSize += C.SizeOf(iDicke)
            iSize += C.SizeOf(lHoehe)
            iSize += C.SizeOf(lBreite)
            iSize += C.SizeOf(iDeckBreite)
            iSize += C.SizeOf(sVerlauf)
            iSize += C.SizeOf(ePreis)

            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim tStream As New ArchiveStream(SizeOf)
            Dim bytes As Byte() = Nothing

            Try
                ' This sequence is the row's byte layout, and Deserialize reads it back in the
                ' same order.
                tStream.WriteBytes(C.Serialize(sArtikelNr))
                tStream.WriteBytes(C.Serialize(iStueck))
                tStream.WriteBytes(C.Serialize(iDicke))
                tStream.WriteBytes(C.Serialize(lHoehe))
                tStream.WriteBytes(C.Serialize(lBreite))
                tStream.WriteBytes(C.Serialize(iDeckBreite))
                tStream.WriteBytes(C.Serialize(sVerlauf))
                tStream.WriteBytes(C.Serialize(ePreis))
                bytes = tStream.ToArray
            Finally
                tStream.Flush()
                tStream.Close()
            End Try

            Return bytes
        End Function

        '---
        '--- Override
        '---
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim bEqual As Boolean = False

            ' Demands the exact runtime type, so Nothing or another type gives False before the
            ' cast.
            If Not ReferenceEquals(obj, Nothing) AndAlso _
               Me.GetType().Equals(obj.GetType) Then
                bEqual = Me.Equals(DirectCast(obj, Sandwichzeile))
            End If

            Return bEqual
        End Function

        '---
        '--- IEquatable
        '---
        Public Overloads Function Equals(ByVal other As Sandwichzeile) As Boolean Implements IEquatable(Of Sandwichzeile).Equals
            Dim bEqual As Boolean = False

            If Not ReferenceEquals(other, Nothing) Then
                ' The same reference gives True at once. Otherwise all eight fields must match,
                ' with And evaluating every comparison, and ePreis compared as an exact Single, so
                ' 1.0 and 1.0000001 count as different.
                If ReferenceEquals(other, Me) Then
                    bEqual = True
                ElseIf Me.sArtikelNr.Equals(other.sArtikelNr) And _
                       Me.iStueck = other.iStueck And _
                       Me.iDicke = other.iDicke And _
                       Me.lHoehe = other.lHoehe And _
                       Me.lBreite = other.lBreite And _
                       Me.iDeckBreite = other.iDeckBreite And _
                       Me.sVerlauf = other.sVerlauf And _
                       Me.ePreis = other.ePreis Then

                    bEqual = True
                End If
            End If

            Return bEqual
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds three Short values and two Char values, with cloning and a byte encoding. Like
    ''' schnitte1, it has no object members, so Clone copies every field by value.
    ''' </summary>
    <CLSCompliant(False)> _
    Public NotInheritable Class schnittseite
        Implements ISimpleCloneable(Of schnittseite), _
                   ITransformable

        '---
        '--- Felder
        '---
        Private m_koord As Short      'X-Koordinate der Schnittseite
        Private m_y As Short      'Y-Koordinate der Schnittseite
        Private m_kenn As Char       'Kennzeichen der Fensterzeile 
        'R=Rollo
        'M=Gleitschiene
        Private m_lfdnr As Short       'Schieber- bzw. Rollonummer
        Private m_bogen As Char       'Kennzeichen des Kastenbogen
        'oben,unten oder keins
        '---
        '--- Konstanten
        '---
        Private Const s_Version As Integer = 1

        Public Sub New()
            '--- Default constructor
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Starts from the default values of all five fields and then overwrites them from the
            ' bytes.
            Deserialize(transformation)
        End Sub

        '---
        '--- Eigenschaften
        '---
        Public Property koord() As Short
            Get
                Return m_koord
            End Get
            Set(ByVal value As Short)
                m_koord = value
            End Set
        End Property

        Public Property y() As Short
            Get
                Return m_y
            End Get
            Set(ByVal value As Short)
                m_y = value
            End Set
        End Property

        Public Property kenn() As Char
            Get
                Return m_kenn
            End Get
            Set(ByVal value As Char)
                m_kenn = value
            End Set
        End Property

        Public Property lfdnr() As Short
            Get
                Return m_lfdnr
            End Get
            Set(ByVal value As Short)
                m_lfdnr = value
            End Set
        End Property

        Public Property bogen() As Char
            Get
                Return m_bogen
            End Get
            Set(ByVal value As Char)
                m_bogen = value
            End Set
        End Property

        '---
        '--- ITransformable members
        '---
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim tStream As New ArchiveStream(transformation)

            Try
                ' Reads koord, y, kenn, lfdnr and bogen in that order, which must stay identical
                ' to Serialize and SizeOf.
                C.Deserialize(tStream, koord)
                C.Deserialize(tStream, y)
                C.Deserialize(tStream, kenn)
                C.Deserialize(tStream, lfdnr)
                C.Deserialize(tStream, bogen)
            Finally
                tStream.Flush()
                tStream.Close()
            End Try
        End Sub

        Public Function Clone() As schnittseite Implements ISimpleCloneable(Of schnittseite).Clone
            ' Copies all five fields. A field added to the class must also be listed here, or its
            ' clone gets the default value.
            Return New schnittseite With {.koord = Me.koord, _
                                          .y = Me.y, _
                                          .kenn = Me.kenn, _
                                          .lfdnr = Me.lfdnr, _
                                          .bogen = Me.bogen}
        End Function

        '---
        '--- ITransformable shadows
        '---
        Public Shadows Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Sums the same five fields that Serialize writes. The total is passed when Serialize
            ' creates its stream.
            Dim iSize As Integer = 0

            iSize += C.SizeOf(koord)
            iSize += C.SizeOf(y)
            iSize += C.SizeOf(kenn)
            iSize += C.SizeOf(lfdnr)
            iSize += C.SizeOf(bogen)

            Return iSize
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim tStream As New ArchiveStream(SizeOf)
            Dim bytes As Byte() = Nothing

            Try
                ' The write order here defines the layout that Deserialize expects, starting with
                ' koord and ending with bogen.
                tStream.WriteBytes(C.Serialize(koord))
                tStream.WriteBytes(C.Serialize(y))
                tStream.WriteBytes(C.Serialize(kenn))
                tStream.WriteBytes(C.Serialize(lfdnr))
                tStream.WriteBytes(C.Serialize(bogen))
                ' Taken inside Try, so the array exists before Close runs. A failed write leaves
                ' by exception instead of returning a partial result.
                bytes = tStream.ToArray
            Finally
                tStream.Flush()
                tStream.Close()
            End Try

            Return bytes
        End Function

    End Class

End Namespace
