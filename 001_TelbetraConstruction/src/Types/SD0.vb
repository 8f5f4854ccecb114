' Holds one fixed-layout record of nineteen fixed-width text fields and twenty single-character
' fields, and converts it to and from a byte array. Each text field is created with its width, and
' every text setter rebuilds the incoming value at the width already held, so the widths set by
' the field initializers stay in place for the life of the instance. Serialize sizes its stream
' from SizeOf and then writes the fields one after another. Deserialize reads them back in the
' same sequence through the properties. Clone, Deserialize, SizeOf and Serialize each walk the
' full field list, and the last three must keep one shared order for a round trip to give back the
' same record.
Imports Telbetra.Framework.Dynamic.ValueTypes
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Because the class cannot be inherited, the fields declared here are the whole record. A new
    ''' field has to be added at the same position in Clone, Deserialize, SizeOf and Serialize, or
    ''' later fields are read from the wrong place.
    ''' </summary>
    Public NotInheritable Class SD0
        Implements ISimpleCloneable(Of SD0)
        Implements ITransformable

        ''' <summary>
        ''' Each FixedString is constructed with its width here, and the setters later read Length
        ''' from these instances. The nineteen text widths add up to 480 characters, for example 3
        ''' for d0, 8 for rufpgm, 12 for auftrnr and 340 for d11.
        ''' </summary>
        Private m_d0 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(3)
        Private m_rufpgm As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(8)
        Private m_d1 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(2)
        Private m_auftrnr As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(12)
        Private m_Pfad As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(4)
        Private m_posnr As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(8)
        Private m_physpos As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(4)
        ''' <summary>
        ''' Single-character fields start as the null character until set or read. Unlike the text
        ''' fields, no width or null check applies to them.
        ''' </summary>
        Private m_steuerung As Char
        Private m_d2 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(6)
        Private m_pgmversion As Char
        Private m_d3 As Char
        Private m_posinfo As Char
        Private m_material As Char
        Private m_d4 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(5)
        Private m_formnr As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(9)
        Private m_kalkneu As Char
        Private m_neuberech As Char
        Private m_breitetyp As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(4)
        Private m_hoehetyp As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(4)
        Private m_textneu As Char
        Private m_d5 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(23)
        Private m_menubild As Char
        Private m_d6 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(3)
        Private m_bezugfenster As Char
        Private m_aufdpH As Char
        Private m_aufdpK As Char
        Private m_aufdpA As Char
        Private m_aufdpU As Char
        Private m_FSsystem As Char
        Private m_d7 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(5)
        Private m_modusfenstermass As Char
        Private m_bezugpfosten As Char
        Private m_d8 As Char
        Private m_sprkombi As Char
        Private m_d9 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(2)
        Private m_GriffInBild As Char
        Private m_d10 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(27)
        Private m_flgalt As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(11)
        ''' <summary>
        ''' The widest field at 340 characters, and the last one in every list below, so it closes
        ''' the record layout. Together with the twenty single characters, the record spans 480 plus
        ''' 20, or 500 characters before Utility turns them into bytes.
        ''' </summary>
        Private m_d11 As Telbetra.Construction.Text.FixedString = New Telbetra.Construction.Text.FixedString(340)

        ''' <summary>
        ''' Reported unchanged through Version. Neither Serialize nor Deserialize writes or compares
        ''' it, so the byte layout itself carries no version value from this class.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Leaves every field at its initializer value: fixed strings of their declared widths and
        ''' null characters.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so every FixedString already has its width when
        ''' Deserialize fills it from the given bytes. Deserialize has only a Finally block, so any
        ''' exception from a read reaches the caller of this constructor.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            Deserialize(transformation)
        End Sub

        Public Property d0 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d0
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                ' Nothing is rejected before m_d0.Length is used. This keeps the field non-null
                ' for later getters, Clone, SizeOf and Serialize, which all dereference it without
                ' a check.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The width passed is m_d0.Length, 3, whatever the length of value. The caller's
                ' object is not stored; a new FixedString is built from it at the field's own
                ' width. The same pattern repeats in every text setter below.
                m_d0 = New Telbetra.Construction.Text.FixedString(m_d0.Length, value)
            End Set
        End Property

        Public Property rufpgm As Telbetra.Construction.Text.FixedString
            Get
                Return m_rufpgm
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_rufpgm = New Telbetra.Construction.Text.FixedString(m_rufpgm.Length, value)
            End Set
        End Property

        Public Property d1 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d1
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_d1 = New Telbetra.Construction.Text.FixedString(m_d1.Length, value)
            End Set
        End Property

        Public Property auftrnr As Telbetra.Construction.Text.FixedString
            Get
                Return m_auftrnr
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Rebuilt at 12, the width of m_auftrnr, after the same null check as the other
                ' text setters.
                m_auftrnr = New Telbetra.Construction.Text.FixedString(m_auftrnr.Length, value)
            End Set
        End Property

        Public Property Pfad As Telbetra.Construction.Text.FixedString
            Get
                Return m_Pfad
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_Pfad = New Telbetra.Construction.Text.FixedString(m_Pfad.Length, value)
            End Set
        End Property

        Public Property posnr As Telbetra.Construction.Text.FixedString
            Get
                Return m_posnr
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_posnr = New Telbetra.Construction.Text.FixedString(m_posnr.Length, value)
            End Set
        End Property

        Public Property physpos As Telbetra.Construction.Text.FixedString
            Get
                Return m_physpos
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_physpos = New Telbetra.Construction.Text.FixedString(m_physpos.Length, value)
            End Set
        End Property

        ''' <summary>
        ''' Single-character properties store the value as given. Any character, the null character
        ''' included, is accepted and later serialized as is.
        ''' </summary>
        Public Property steuerung As Char
            Get
                Return m_steuerung
            End Get
            Set(ByVal value As Char)
                ' No check is needed here: a Char cannot be Nothing and has no width to keep.
                m_steuerung = value
            End Set
        End Property

        Public Property d2 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d2
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_d2 = New Telbetra.Construction.Text.FixedString(m_d2.Length, value)
            End Set
        End Property

        Public Property pgmversion As Char
            Get
                Return m_pgmversion
            End Get
            Set(ByVal value As Char)
                m_pgmversion = value
            End Set
        End Property

        Public Property d3 As Char
            Get
                Return m_d3
            End Get
            Set(ByVal value As Char)
                m_d3 = value
            End Set
        End Property

        Public Property posinfo As Char
            Get
                Return m_posinfo
            End Get
            Set(ByVal value As Char)
                m_posinfo = value
            End Set
        End Property

        Public Property material As Char
            Get
                Return m_material
            End Get
            Set(ByVal value As Char)
                m_material = value
            End Set
        End Property

        Public Property d4 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d4
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Rebuilt at 5, the width of m_d4. For example, assigning a 9-character value
                ' still passes 5 as the length.
                m_d4 = New Telbetra.Construction.Text.FixedString(m_d4.Length, value)
            End Set
        End Property

        Public Property formnr As Telbetra.Construction.Text.FixedString
            Get
                Return m_formnr
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_formnr = New Telbetra.Construction.Text.FixedString(m_formnr.Length, value)
            End Set
        End Property

        Public Property kalkneu As Char
            Get
                Return m_kalkneu
            End Get
            Set(ByVal value As Char)
                m_kalkneu = value
            End Set
        End Property

        Public Property neuberech As Char
            Get
                Return m_neuberech
            End Get
            Set(ByVal value As Char)
                m_neuberech = value
            End Set
        End Property

        Public Property breitetyp As Telbetra.Construction.Text.FixedString
            Get
                Return m_breitetyp
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_breitetyp = New Telbetra.Construction.Text.FixedString(m_breitetyp.Length, value)
            End Set
        End Property

        Public Property hoehetyp As Telbetra.Construction.Text.FixedString
            Get
                Return m_hoehetyp
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_hoehetyp = New Telbetra.Construction.Text.FixedString(m_hoehetyp.Length, value)
            End Set
        End Property

        Public Property textneu As Char
            Get
                Return m_textneu
            End Get
            Set(ByVal value As Char)
                m_textneu = value
            End Set
        End Property

        Public Property d5 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d5
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_d5 = New Telbetra.Construction.Text.FixedString(m_d5.Length, value)
            End Set
        End Property

        Public Property menubild As Char
            Get
                Return m_menubild
            End Get
            Set(ByVal value As Char)
                m_menubild = value
            End Set
        End Property

        Public Property d6 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d6
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Rebuilt at 3 from m_d6.Length, so d6 and d0 keep equal widths even though they
                ' are separate fields.
                m_d6 = New Telbetra.Construction.Text.FixedString(m_d6.Length, value)
            End Set
        End Property

        Public Property bezugfenster As Char
            Get
                Return m_bezugfenster
            End Get
            Set(ByVal value As Char)
                m_bezugfenster = value
            End Set
        End Property

        Public Property aufdpH As Char
            Get
                Return m_aufdpH
            End Get
            Set(ByVal value As Char)
                m_aufdpH = value
            End Set
        End Property

        Public Property aufdpK As Char
            Get
                Return m_aufdpK
            End Get
            Set(ByVal value As Char)
                m_aufdpK = value
            End Set
        End Property

        Public Property aufdpA As Char
            Get
                Return m_aufdpA
            End Get
            Set(ByVal value As Char)
                m_aufdpA = value
            End Set
        End Property

        Public Property aufdpU As Char
            Get
                Return m_aufdpU
            End Get
            Set(ByVal value As Char)
                m_aufdpU = value
            End Set
        End Property

        Public Property FSsystem As Char
            Get
                Return m_FSsystem
            End Get
            Set(ByVal value As Char)
                m_FSsystem = value
            End Set
        End Property

        Public Property d7 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d7
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_d7 = New Telbetra.Construction.Text.FixedString(m_d7.Length, value)
            End Set
        End Property

        Public Property modusfenstermass As Char
            Get
                Return m_modusfenstermass
            End Get
            Set(ByVal value As Char)
                m_modusfenstermass = value
            End Set
        End Property

        Public Property bezugpfosten As Char
            Get
                Return m_bezugpfosten
            End Get
            Set(ByVal value As Char)
                m_bezugpfosten = value
            End Set
        End Property

        Public Property d8 As Char
            Get
                Return m_d8
            End Get
            Set(ByVal value As Char)
                m_d8 = value
            End Set
        End Property

        Public Property sprkombi As Char
            Get
                Return m_sprkombi
            End Get
            Set(ByVal value As Char)
                m_sprkombi = value
            End Set
        End Property

        Public Property d9 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d9
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_d9 = New Telbetra.Construction.Text.FixedString(m_d9.Length, value)
            End Set
        End Property

        Public Property GriffInBild As Char
            Get
                Return m_GriffInBild
            End Get
            Set(ByVal value As Char)
                m_GriffInBild = value
            End Set
        End Property

        Public Property d10 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d10
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_d10 = New Telbetra.Construction.Text.FixedString(m_d10.Length, value)
            End Set
        End Property

        Public Property flgalt As Telbetra.Construction.Text.FixedString
            Get
                Return m_flgalt
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_flgalt = New Telbetra.Construction.Text.FixedString(m_flgalt.Length, value)
            End Set
        End Property

        Public Property d11 As Telbetra.Construction.Text.FixedString
            Get
                Return m_d11
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Rebuilt at 340, the width fixed by the field initializer. As the last field in
                ' the layout, its width decides where the serialized record ends.
                m_d11 = New Telbetra.Construction.Text.FixedString(m_d11.Length, value)
            End Set
        End Property

#Region " ISimpleCloneable "

        ''' <summary>
        ''' Each text field is cloned and then passed through its setter, which rebuilds it at the
        ''' new instance's width. That width equals this instance's width, because both come from
        ''' the same initializers and the setters never change it. Char fields are value types and
        ''' are copied directly. Because each assignment targets its own property, the order of this
        ''' list has no effect on the result.
        ''' </summary>
        Public Function Clone() As SD0 Implements ISimpleCloneable(Of SD0).Clone
            Return New SD0 With {
                .d0 = d0.Clone(),
                .rufpgm = rufpgm.Clone(),
                .d1 = d1.Clone(),
                .auftrnr = auftrnr.Clone(),
                .Pfad = Pfad.Clone(),
                .posnr = posnr.Clone(),
                .physpos = physpos.Clone(),
                .steuerung = steuerung,
                .d2 = d2.Clone(),
                .pgmversion = pgmversion,
                .d3 = d3,
                .posinfo = posinfo,
                .material = material,
                .d4 = d4.Clone(),
                .formnr = formnr.Clone(),
                .kalkneu = kalkneu,
                .neuberech = neuberech,
                .breitetyp = breitetyp.Clone(),
                .hoehetyp = hoehetyp.Clone(),
                .textneu = textneu,
                .d5 = d5.Clone(),
                .menubild = menubild,
                .d6 = d6.Clone(),
                .bezugfenster = bezugfenster,
                .aufdpH = aufdpH,
                .aufdpK = aufdpK,
                .aufdpA = aufdpA,
                .aufdpU = aufdpU,
                .FSsystem = FSsystem,
                .d7 = d7.Clone(),
                .modusfenstermass = modusfenstermass,
                .bezugpfosten = bezugpfosten,
                .d8 = d8,
                .sprkombi = sprkombi,
                .d9 = d9.Clone(),
                .GriffInBild = GriffInBild,
                .d10 = d10.Clone(),
                .flgalt = flgalt.Clone(),
                .d11 = d11.Clone()
            }
        End Function

#End Region

#Region " ITransformable "

        ''' <summary>
        ''' Returns the constant s_Version, 1, for every instance regardless of its field values.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads fields in one fixed sequence that mirrors Serialize and SizeOf. Moving or removing
        ''' a line here without the same change there would make every later field take the wrong
        ''' bytes. The fields are filled in place, so a failure partway through leaves the earlier
        ''' fields already set and the later ones unchanged.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The stream wraps the incoming array, and the Finally block releases it whether or
            ' not a read fails.
            Dim arc As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(transformation)

            Try
                ' Each text field is passed as its property, so the value read is taken at that
                ' property's width. For example, d0 covers 3 characters and rufpgm the next 8.
                Utility.Deserialize(arc, d0)
                Utility.Deserialize(arc, rufpgm)
                Utility.Deserialize(arc, d1)
                Utility.Deserialize(arc, auftrnr)
                Utility.Deserialize(arc, Pfad)
                Utility.Deserialize(arc, posnr)
                Utility.Deserialize(arc, physpos)
                ' Single characters use the explicit Of Char form. SizeOf and Serialize use the
                ' same form at the same positions, so all three treat the character fields alike.
                Utility.Deserialize(Of Char)(arc, steuerung)
                Utility.Deserialize(arc, d2)
                Utility.Deserialize(Of Char)(arc, pgmversion)
                Utility.Deserialize(Of Char)(arc, d3)
                Utility.Deserialize(Of Char)(arc, posinfo)
                Utility.Deserialize(Of Char)(arc, material)
                Utility.Deserialize(arc, d4)
                Utility.Deserialize(arc, formnr)
                Utility.Deserialize(Of Char)(arc, kalkneu)
                Utility.Deserialize(Of Char)(arc, neuberech)
                Utility.Deserialize(arc, breitetyp)
                Utility.Deserialize(arc, hoehetyp)
                Utility.Deserialize(Of Char)(arc, textneu)
                Utility.Deserialize(arc, d5)
                Utility.Deserialize(Of Char)(arc, menubild)
                Utility.Deserialize(arc, d6)
                Utility.Deserialize(Of Char)(arc, bezugfenster)
                Utility.Deserialize(Of Char)(arc, aufdpH)
                Utility.Deserialize(Of Char)(arc, aufdpK)
                Utility.Deserialize(Of Char)(arc, aufdpA)
                Utility.Deserialize(Of Char)(arc, aufdpU)
                Utility.Deserialize(Of Char)(arc, FSsystem)
                Utility.Deserialize(arc, d7)
                Utility.Deserialize(Of Char)(arc, modusfenstermass)
                Utility.Deserialize(Of Char)(arc, bezugpfosten)
                Utility.Deserialize(Of Char)(arc, d8)
                Utility.Deserialize(Of Char)(arc, sprkombi)
                Utility.Deserialize(arc, d9)
                Utility.Deserialize(Of Char)(arc, GriffInBild)
                Utility.Deserialize(arc, d10)
                Utility.Deserialize(arc, flgalt)
                ' d11 is the last read. Nothing after it is read here, so the byte array is not
                ' checked for trailing data.
                Utility.Deserialize(arc, d11)
            Finally
                ' Flush and Close run even when a read throws. The exception then continues to the
                ' caller after the stream has been released.
                arc.Flush()
                arc.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Adds up the serialized size of every field in the same order as Serialize. Serialize
        ''' uses the total as the capacity of its stream, so both lists must name the same fields.
        ''' The character count behind it is 480 text plus 20 single characters, or 500. The byte
        ''' total depends on how Utility.SizeOf measures each type.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Starting from 0 lets every field term begin with a plus, so lines can be added,
            ' removed or moved one at a time.
            Return 0 _
                + Utility.SizeOf(d0) _
                + Utility.SizeOf(rufpgm) _
                + Utility.SizeOf(d1) _
                + Utility.SizeOf(auftrnr) _
                + Utility.SizeOf(Pfad) _
                + Utility.SizeOf(posnr) _
                + Utility.SizeOf(physpos) _
                + Utility.SizeOf(Of Char)(steuerung) _
                + Utility.SizeOf(d2) _
                + Utility.SizeOf(Of Char)(pgmversion) _
                + Utility.SizeOf(Of Char)(d3) _
                + Utility.SizeOf(Of Char)(posinfo) _
                + Utility.SizeOf(Of Char)(material) _
                + Utility.SizeOf(d4) _
                + Utility.SizeOf(formnr) _
                + Utility.SizeOf(Of Char)(kalkneu) _
                + Utility.SizeOf(Of Char)(neuberech) _
                + Utility.SizeOf(breitetyp) _
                + Utility.SizeOf(hoehetyp) _
                + Utility.SizeOf(Of Char)(textneu) _
                + Utility.SizeOf(d5) _
                + Utility.SizeOf(Of Char)(menubild) _
                + Utility.SizeOf(d6) _
                + Utility.SizeOf(Of Char)(bezugfenster) _
                + Utility.SizeOf(Of Char)(aufdpH) _
                + Utility.SizeOf(Of Char)(aufdpK) _
                + Utility.SizeOf(Of Char)(aufdpA) _
                + Utility.SizeOf(Of Char)(aufdpU) _
                + Utility.SizeOf(Of Char)(FSsystem) _
                + Utility.SizeOf(d7) _
                + Utility.SizeOf(Of Char)(modusfenstermass) _
                + Utility.SizeOf(Of Char)(bezugpfosten) _
                + Utility.SizeOf(Of Char)(d8) _
                + Utility.SizeOf(Of Char)(sprkombi) _
                + Utility.SizeOf(d9) _
                + Utility.SizeOf(Of Char)(GriffInBild) _
                + Utility.SizeOf(d10) _
                + Utility.SizeOf(flgalt) _
                + Utility.SizeOf(d11)
        End Function

        ''' <summary>
        ''' Allocates the stream with the capacity from SizeOf, then appends each field's bytes in
        ''' declaration order. The result is the layout that Deserialize and the byte-array
        ''' constructor read back.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf is computed again on each call rather than cached, so a field added to both
            ' lists is counted without further changes.
            Dim arc As Framework.IO.ArchiveStream = New Framework.IO.ArchiveStream(SizeOf())
            ' Assigned only at the end of the Try block. If an earlier write throws, the method
            ' leaves through Finally with that exception and does not return this value.
            Dim retVal() As Byte = Nothing

            Try
                ' Each Utility.Serialize call turns one field into bytes, and WriteBytes appends
                ' them right after the previous field. This is how the fixed positions that
                ' Deserialize relies on come about.
                arc.WriteBytes(Utility.Serialize(d0))
                arc.WriteBytes(Utility.Serialize(rufpgm))
                arc.WriteBytes(Utility.Serialize(d1))
                arc.WriteBytes(Utility.Serialize(auftrnr))
                arc.WriteBytes(Utility.Serialize(Pfad))
                arc.WriteBytes(Utility.Serialize(posnr))
                arc.WriteBytes(Utility.Serialize(physpos))
                ' Characters use the Of Char form, matching the reads in Deserialize and the terms
                ' in SizeOf at the same position.
                arc.WriteBytes(Utility.Serialize(Of Char)(steuerung))
                arc.WriteBytes(Utility.Serialize(d2))
                arc.WriteBytes(Utility.Serialize(Of Char)(pgmversion))
                arc.WriteBytes(Utility.Serialize(Of Char)(d3))
                arc.WriteBytes(Utility.Serialize(Of Char)(posinfo))
                arc.WriteBytes(Utility.Serialize(Of Char)(material))
                arc.WriteBytes(Utility.Serialize(d4))
                arc.WriteBytes(Utility.Serialize(formnr))
                arc.WriteBytes(Utility.Serialize(Of Char)(kalkneu))
                arc.WriteBytes(Utility.Serialize(Of Char)(neuberech))
                arc.WriteBytes(Utility.Serialize(breitetyp))
                arc.WriteBytes(Utility.Serialize(hoehetyp))
                arc.WriteBytes(Utility.Serialize(Of Char)(textneu))
                arc.WriteBytes(Utility.Serialize(d5))
                arc.WriteBytes(Utility.Serialize(Of Char)(menubild))
                arc.WriteBytes(Utility.Serialize(d6))
                arc.WriteBytes(Utility.Serialize(Of Char)(bezugfenster))
                arc.WriteBytes(Utility.Serialize(Of Char)(aufdpH))
                arc.WriteBytes(Utility.Serialize(Of Char)(aufdpK))
                arc.WriteBytes(Utility.Serialize(Of Char)(aufdpA))
                arc.WriteBytes(Utility.Serialize(Of Char)(aufdpU))
                arc.WriteBytes(Utility.Serialize(Of Char)(FSsystem))
                arc.WriteBytes(Utility.Serialize(d7))
                arc.WriteBytes(Utility.Serialize(Of Char)(modusfenstermass))
                arc.WriteBytes(Utility.Serialize(Of Char)(bezugpfosten))
                arc.WriteBytes(Utility.Serialize(Of Char)(d8))
                arc.WriteBytes(Utility.Serialize(Of Char)(sprkombi))
                arc.WriteBytes(Utility.Serialize(d9))
                arc.WriteBytes(Utility.Serialize(Of Char)(GriffInBild))
                arc.WriteBytes(Utility.Serialize(d10))
                arc.WriteBytes(Utility.Serialize(flgalt))
                ' d11 closes the record, matching the last read in Deserialize and the last term
                ' in SizeOf.
                arc.WriteBytes(Utility.Serialize(d11))

                ' The array is taken inside the Try block, before Flush and Close in the Finally
                ' release the stream.
                retVal = arc.ToArray()
            Finally
                arc.Flush()
                arc.Close()
            End Try

            Return retVal
        End Function

#End Region

    End Class

End Namespace
