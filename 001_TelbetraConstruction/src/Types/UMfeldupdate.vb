Imports Telbetra.Framework.IO
Imports System.ServiceModel

Namespace Types

    ''' <summary>
    ''' This is a record of 37 fields, each either a fixed-size value or a fixed-length array.
    ''' Serialize, Deserialize, SizeOf and Clone each list all 37. A field added to one list must be
    ''' added to all four, and at the same position in the first three.
    ''' </summary>
    Public NotInheritable Class UMfeldupdate
        Implements ISimpleCloneable(Of UMfeldupdate), ITransformable

#Region "Members"
        ''' <summary>
        ''' These seven Byte fields and sModusAuf are plain values. Their setters accept any value
        ''' from 0 to 255 without a check, and Clone copies them by assignment.
        ''' </summary>
        Private m_kzstulp As Byte
        ''' <summary>
        ''' All fields from here to m_sPivotmass are declared in the same order that Serialize
        ''' writes them and Deserialize reads them. The list therefore also maps the byte layout:
        ''' kzstulp is the first field and sPivotmass the 37th and last.
        ''' </summary>
        Private m_ebene As Byte
        Private m_rang As Byte
        Private m_webvon As Byte
        Private m_webbis As Byte
        Private m_sebvon As Byte
        Private m_sebbis As Byte

        ''' <summary>
        ''' Each ByteN field gets its own instance from its initializer, and field initializers run
        ''' before the body of either constructor. That is why SizeOf, Serialize and Clone can use
        ''' these fields directly, with no check for Nothing.
        ''' </summary>
        Private m_flgtyp As New Byte8S
        ''' <summary>
        ''' An upper bound of 0 gives one entry. anzsch and fuptr hold two entries each, and sIdNr,
        ''' sIdWo and iStVar hold four each. The array setters accept only these exact lengths.
        ''' </summary>
        Private m_flgsystem(0) As Byte20
        Private m_sRest As New Byte2S
        ''' <summary>
        ''' Byte2 is compared with Nothing in the setters, so it is a reference type. This
        ''' declaration creates two empty slots, not Byte2 instances, so the entries begin as
        ''' Nothing. The constructors leave filling them to Initialize or Deserialize.
        ''' </summary>
        Private m_anzsch(1) As Byte2
        Private m_fuptr(1) As Byte2
        Private m_beschlag As New Byte5
        Private m_schwx As New Byte4
        Private m_schwy As New Byte4
        Private m_preistab As New Byte8S
        ''' <summary>
        ''' sIdNr and sIdWo are arrays of plain Byte values, so Array.Copy alone gives the clone
        ''' values of its own.
        ''' </summary>
        Private m_sIdNr(3) As Byte
        Private m_sIdWo(3) As Byte
        Private m_sModusAuf As Byte
        Private m_sAufschlag As New Byte10
        Private m_iGriffsitz As New Byte2
        Private m_sGriffsitz As New Byte4S
        ''' <summary>
        ''' The setter copies into this array and never replaces it, so its length of four stays as
        ''' declared here. SizeOf and Serialize see the same array length in every instance.
        ''' </summary>
        Private m_iStVar(3) As Byte2
        Private m_sFrei As New Byte2
        Private m_sFlgtypErg As New Byte12
        Private m_sPreistabErg As New Byte12
        Private m_iNrER As New Byte2
        Private m_iWoEckigRund As New Byte2
        Private m_iModusEckigRund As New Byte2
        Private m_sStichEckigRund As New Byte6
        Private m_sBesHersteller As New Byte6
        Private m_eGriffsitz As New Byte4
        Private m_sGriff As New Byte6
        Private m_sPrfcontainer As New Byte50
        Private m_sSystemVariante As New Byte20
        Private m_iLaufSpur As New Byte2
        Private m_sPivotmass As New Byte6

#End Region
#Region "Properties"

        ''' <summary>
        ''' Deserialize, SizeOf, Serialize and Clone all reach this value through the property
        ''' rather than the field, so a change to the property affects all four.
        ''' </summary>
        Public Property kzstulp() As Byte
            Get
                Return m_kzstulp
            End Get
            Set(ByVal Value As Byte)
                m_kzstulp = Value
            End Set
        End Property

        Public Property ebene() As Byte
            Get
                Return m_ebene
            End Get
            Set(ByVal Value As Byte)
                m_ebene = Value
            End Set
        End Property

        Public Property rang() As Byte
            Get
                Return m_rang
            End Get
            Set(ByVal Value As Byte)
                m_rang = Value
            End Set
        End Property

        Public Property webvon() As Byte
            Get
                Return m_webvon
            End Get
            Set(ByVal Value As Byte)
                m_webvon = Value
            End Set
        End Property

        Public Property webbis() As Byte
            Get
                Return m_webbis
            End Get
            Set(ByVal Value As Byte)
                m_webbis = Value
            End Set
        End Property

        Public Property sebvon() As Byte
            Get
                Return m_sebvon
            End Get
            Set(ByVal Value As Byte)
                m_sebvon = Value
            End Set
        End Property

        Public Property sebbis() As Byte
            Get
                Return m_sebbis
            End Get
            Set(ByVal Value As Byte)
                m_sebbis = Value
            End Set
        End Property

        Public Property flgtyp() As Byte8S
            Get
                ' The getter returns the stored instance itself. Changes made through it appear in
                ' this record and in anything else that holds the same reference.
                Return m_flgtyp
            End Get
            Set(ByVal Value As Byte8S)
                ' Rejecting Nothing keeps this field non-null, which Clone relies on because it
                ' calls Clone() on it without a check. Every ByteN setter below follows the same
                ' rule.
                If Value Is Nothing Then
                    ' The check runs before the field is touched, so a rejected set leaves the
                    ' previous instance in place.
                    Throw New ArgumentNullException("value")
                End If

                ' The given instance is stored, not copied, so a caller that keeps the reference
                ' shares it with this record.
                m_flgtyp = Value
            End Set
        End Property

        ''' <summary>
        ''' A one-entry array of Byte20. Because the getter returns the live reference, Initialize,
        ''' Utility.Clone and Deserialize can all work on this record's own array through the
        ''' property.
        ''' </summary>
        Public Property flgsystem() As Byte20()
            Get
                ' This returns the live array, so edits to its entries reach this record directly.
                Return m_flgsystem
            End Get
            Set(ByVal Value As Byte20())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The length must stay at 1. Copying into the existing array keeps the serialized
                ' size fixed and keeps a reference from the getter pointing at current data.
                If (m_flgsystem.Length <> Value.Length) Then
                    ' For example, a two-entry array fails here because its length of 2 differs
                    ' from the current length of 1. Nothing is copied, and the old entry stays in
                    ' place.
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Array.Copy of Byte20 entries copies references. After the set, the record and
                ' the caller's array hold the same entry instances, and only the outer array
                ' belongs to the record alone. If Value is the array the getter returned, each
                ' entry is copied onto itself and nothing changes.
                Array.Copy(Value, m_flgsystem, Value.Length)
            End Set
        End Property

        Public Property sRest() As Byte2S
            Get
                Return m_sRest
            End Get
            Set(ByVal Value As Byte2S)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sRest = Value
            End Set
        End Property

        ''' <summary>
        ''' A two-entry Byte2 array that keeps the same rules as flgsystem: the getter returns the
        ''' live array, the length is fixed, and the setter copies entries by reference.
        ''' </summary>
        Public Property anzsch() As Byte2()
            Get
                Return m_anzsch
            End Get
            Set(ByVal Value As Byte2())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly two entries are accepted.
                If (m_anzsch.Length <> Value.Length) Then
                    ' Arrays of three entries fail this check (3 <> 2), and so do arrays of one
                    ' entry. A single entry can be replaced only through the array that the getter
                    ' returns.
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(Value, m_anzsch, Value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Keeps the same rules as anzsch. The two arrays are separate instances, so writes to one
        ''' never reach the other.
        ''' </summary>
        Public Property fuptr() As Byte2()
            Get
                Return m_fuptr
            End Get
            Set(ByVal Value As Byte2())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly two entries are accepted.
                If (m_fuptr.Length <> Value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(Value, m_fuptr, Value.Length)
            End Set
        End Property

        Public Property beschlag() As Byte5
            Get
                Return m_beschlag
            End Get
            Set(ByVal Value As Byte5)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The reference is stored as given. Assigning one record's beschlag to another
                ' therefore makes both share one instance, which is why Clone passes
                ' beschlag.Clone() instead.
                m_beschlag = Value
            End Set
        End Property

        Public Property schwx() As Byte4
            Get
                Return m_schwx
            End Get
            Set(ByVal Value As Byte4)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_schwx = Value
            End Set
        End Property

        Public Property schwy() As Byte4
            Get
                Return m_schwy
            End Get
            Set(ByVal Value As Byte4)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_schwy = Value
            End Set
        End Property

        Public Property preistab() As Byte8S
            Get
                Return m_preistab
            End Get
            Set(ByVal Value As Byte8S)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_preistab = Value
            End Set
        End Property

        Public Property sIdNr() As Byte()
            Get
                Return m_sIdNr
            End Get
            Set(ByVal Value As Byte())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly four bytes are accepted.
                If (m_sIdNr.Length <> Value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' For Byte arrays Array.Copy copies the values, so the record keeps no link to the
                ' caller's array. For example, setting {1,2,3,4} and then changing the caller's
                ' first element to 9 leaves sIdNr(0) at 1.
                Array.Copy(Value, m_sIdNr, Value.Length)
            End Set
        End Property

        Public Property sIdWo() As Byte()
            Get
                ' This returns the live array. Writing sIdWo(2) = 5 through the getter changes the
                ' record without passing the setter's length check, but it cannot change the
                ' length.
                Return m_sIdWo
            End Get
            Set(ByVal Value As Byte())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly four bytes are accepted.
                If (m_sIdWo.Length <> Value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(Value, m_sIdWo, Value.Length)
            End Set
        End Property


        ''' <summary>
        ''' The 19th of the 37 fields in the layout. It comes right after the two four-entry Byte
        ''' arrays and before sAufschlag.
        ''' </summary>
        Public Property sModusAuf() As Byte
            Get
                Return m_sModusAuf
            End Get
            Set(ByVal Value As Byte)
                m_sModusAuf = Value
            End Set
        End Property

        Public Property sAufschlag() As Byte10
            Get
                Return m_sAufschlag
            End Get
            Set(ByVal Value As Byte10)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sAufschlag = Value
            End Set
        End Property

        Public Property iGriffsitz() As Byte2
            Get
                Return m_iGriffsitz
            End Get
            Set(ByVal Value As Byte2)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_iGriffsitz = Value
            End Set
        End Property

        Public Property sGriffsitz() As Byte4S
            Get
                Return m_sGriffsitz
            End Get
            Set(ByVal Value As Byte4S)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sGriffsitz = Value
            End Set
        End Property

        Public Property iStVar() As Byte2()
            Get
                Return m_iStVar
            End Get
            Set(ByVal Value As Byte2())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' Exactly four entries are accepted.
                If (m_iStVar.Length <> Value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' The entries are Byte2 references, so, as with anzsch, the caller's array and
                ' this record then share the same four entry instances.
                Array.Copy(Value, m_iStVar, Value.Length)
            End Set
        End Property

        Public Property sFrei() As Byte2
            Get
                Return m_sFrei
            End Get
            Set(ByVal Value As Byte2)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sFrei = Value
            End Set
        End Property

        Public Property sFlgtypErg() As Byte12
            Get
                Return m_sFlgtypErg
            End Get
            Set(ByVal Value As Byte12)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sFlgtypErg = Value
            End Set
        End Property

        Public Property sPreistabErg() As Byte12
            Get
                Return m_sPreistabErg
            End Get
            Set(ByVal Value As Byte12)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sPreistabErg = Value
            End Set
        End Property

        ''' <summary>
        ''' Like the other single ByteN fields, iNrER starts with an instance from its initializer,
        ''' and this setter refuses Nothing. Callers of the getter therefore always receive an
        ''' object.
        ''' </summary>
        Public Property iNrER() As Byte2
            Get
                Return m_iNrER
            End Get
            Set(ByVal Value As Byte2)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_iNrER = Value
            End Set
        End Property

        Public Property iWoEckigRund() As Byte2
            Get
                Return m_iWoEckigRund
            End Get
            Set(ByVal Value As Byte2)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_iWoEckigRund = Value
            End Set
        End Property

        Public Property iModusEckigRund() As Byte2
            Get
                Return m_iModusEckigRund
            End Get
            Set(ByVal Value As Byte2)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_iModusEckigRund = Value
            End Set
        End Property

        Public Property sStichEckigRund() As Byte6
            Get
                Return m_sStichEckigRund
            End Get
            Set(ByVal Value As Byte6)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sStichEckigRund = Value
            End Set
        End Property

        Public Property sBesHersteller() As Byte6
            Get
                Return m_sBesHersteller
            End Get
            Set(ByVal Value As Byte6)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sBesHersteller = Value
            End Set
        End Property

        Public Property eGriffsitz() As Byte4
            Get
                Return m_eGriffsitz
            End Get
            Set(ByVal Value As Byte4)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_eGriffsitz = Value
            End Set
        End Property

        Public Property sGriff() As Byte6
            Get
                Return m_sGriff
            End Get
            Set(ByVal Value As Byte6)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sGriff = Value
            End Set
        End Property


        ''' <summary>
        ''' Deserialize does not call this setter, because it reads into m_sPrfcontainer directly.
        ''' Clone and outside callers do go through it, along with its null check.
        ''' </summary>
        Public Property sPrfcontainer() As Byte50
            Get
                Return m_sPrfcontainer
            End Get
            Set(ByVal Value As Byte50)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sPrfcontainer = Value
            End Set
        End Property

        Public Property sSystemVariante() As Byte20
            Get
                Return m_sSystemVariante
            End Get
            Set(ByVal Value As Byte20)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sSystemVariante = Value
            End Set
        End Property

        Public Property iLaufSpur() As Byte2
            Get
                Return m_iLaufSpur
            End Get
            Set(ByVal Value As Byte2)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_iLaufSpur = Value
            End Set
        End Property


        ''' <summary>
        ''' This is the 37th and last field in the layout, so its bytes are the last ones that
        ''' Deserialize consumes from the input array.
        ''' </summary>
        Public Property sPivotmass() As Byte6
            Get
                Return m_sPivotmass
            End Get
            Set(ByVal Value As Byte6)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sPivotmass = Value
            End Set
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New()
            ' The four ByteN arrays are prepared without a fill value, while the two Byte arrays
            ' are given 0 as the value for every entry.
            Initialize(flgsystem)
            ' Each call receives the live array from the getter, so Initialize works on this
            ' record's own arrays. If Initialize takes its argument ByRef, Visual Basic also
            ' writes the result back through the setter, and the setter's length check then
            ' applies.
            Initialize(anzsch)
            Initialize(fuptr)
            Initialize(sIdNr, CByte(0))
            Initialize(sIdWo, CByte(0))
            Initialize(iStVar)
        End Sub

        ''' <summary>
        ''' Deserialization Constructor
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Initialize is not called here, so the array entries depend only on Deserialize.
            Deserialize(transformation)
        End Sub

#End Region

#Region "DATA Version Properties"

        ''' <summary>
        ''' Data Version for Serialization. 
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Serialize does not write this number into the bytes it produces.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                ' The value is always 1 here. Deserialize never compares against it, so bytes with
                ' a different layout are read with this one without any error.
                Return s_Version
            End Get
        End Property

#End Region
#Region "Serialization Methods"

        ''' <summary>
        ''' Reads the given byte array front to back in one pass into the fields of this instance.
        ''' It can also be called on a record already in use.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' The 37 reads follow Serialize line by line. The order is the only link between bytes
            ' and fields, so changing one list without the other misreads every later field.
            Dim objStream As New ArchiveStream(transformation)
            Try
                ' Each property is passed as an argument. If Utility.Deserialize declares the
                ' parameter ByRef, Visual Basic reads the property into a temporary, passes that,
                ' and writes the result back through the setter. The setters' null and length
                ' checks then run on each value read.
                Utility.Deserialize(objStream, kzstulp)
                Utility.Deserialize(objStream, ebene)
                Utility.Deserialize(objStream, rang)
                Utility.Deserialize(objStream, webvon)
                ' Swapping this line with the webvon read would raise no error, because both are
                ' Byte reads. It would silently exchange the two values, so order mistakes between
                ' fields of the same type do not show at run time.
                Utility.Deserialize(objStream, webbis)
                Utility.Deserialize(objStream, sebvon)
                Utility.Deserialize(objStream, sebbis)
                Utility.Deserialize(objStream, flgtyp)
                ' The getter hands the live one-entry array to Utility.Deserialize. Entries read
                ' here land in this record's array even if nothing is written back through the
                ' setter.
                Utility.Deserialize(objStream, flgsystem)
                Utility.Deserialize(objStream, sRest)
                Utility.Deserialize(objStream, anzsch)
                Utility.Deserialize(objStream, fuptr)
                Utility.Deserialize(objStream, beschlag)
                Utility.Deserialize(objStream, schwx)
                Utility.Deserialize(objStream, schwy)
                Utility.Deserialize(objStream, preistab)
                ' The two four-entry Byte arrays are read back to back, with sIdNr first.
                ' Exchanging these two lines would swap their contents without any error.
                Utility.Deserialize(objStream, sIdNr)
                Utility.Deserialize(objStream, sIdWo)
                Utility.Deserialize(objStream, sModusAuf)
                Utility.Deserialize(objStream, sAufschlag)
                Utility.Deserialize(objStream, iGriffsitz)
                Utility.Deserialize(objStream, sGriffsitz)
                Utility.Deserialize(objStream, iStVar)
                Utility.Deserialize(objStream, sFrei)
                Utility.Deserialize(objStream, sFlgtypErg)
                Utility.Deserialize(objStream, sPreistabErg)
                Utility.Deserialize(objStream, iNrER)
                Utility.Deserialize(objStream, iWoEckigRund)
                Utility.Deserialize(objStream, iModusEckigRund)
                Utility.Deserialize(objStream, sStichEckigRund)
                Utility.Deserialize(objStream, sBesHersteller)
                Utility.Deserialize(objStream, eGriffsitz)
                Utility.Deserialize(objStream, sGriff)
                ' Unlike every other read, this passes the field m_sPrfcontainer, so the value
                ' reaches the field directly and the property setter is not involved.
                Utility.Deserialize(objStream, m_sPrfcontainer)
                Utility.Deserialize(objStream, sSystemVariante)
                Utility.Deserialize(objStream, iLaufSpur)
                ' A field added to the layout must be read after this line and written after the
                ' last write in Serialize. Otherwise every read from the point of change onward
                ' shifts.
                Utility.Deserialize(objStream, sPivotmass)
            Finally
                ' The stream is closed even when a read fails. Fields read before the failure are
                ' not restored.
                objStream.Flush()
                objStream.Close()
            End Try
        End Sub

#End Region

#Region "Clone"

        ''' <summary>
        ''' Builds a separate record field by field. The copy shares no outer array with this one.
        ''' It shares no ByteN instance only to the extent that each ByteN Clone and Utility.Clone
        ''' produce new instances.
        ''' </summary>
        Public Function Clone() As UMfeldupdate Implements ISimpleCloneable(Of UMfeldupdate).Clone
            ' The constructor already allocates arrays of the required lengths. The array fields
            ' are copied into them because the array setters refuse any other length.
            Dim newEntity As New UMfeldupdate

            ' Plain Byte values copy by assignment. The ByteN fields are cloned because their
            ' setters store the reference given, and assigning would share it.
            newEntity.kzstulp = kzstulp
            newEntity.ebene = ebene
            newEntity.rang = rang
            newEntity.webvon = webvon
            newEntity.webbis = webbis
            newEntity.sebvon = sebvon
            newEntity.sebbis = sebbis
            ' Because the copy goes through the setter, a ByteN Clone that returned Nothing would
            ' raise ArgumentNullException here rather than leave a null field in the new record.
            newEntity.flgtyp = flgtyp.Clone()
            ' Utility.Clone receives newEntity.flgsystem from the getter, which is the new
            ' record's live array, so whatever it writes there belongs to the copy. The same holds
            ' for anzsch, fuptr and iStVar below.
            Utility.Clone(flgsystem, newEntity.flgsystem)
            newEntity.sRest = sRest.Clone()
            Utility.Clone(anzsch, newEntity.anzsch)
            Utility.Clone(fuptr, newEntity.fuptr)
            newEntity.beschlag = beschlag.Clone()
            newEntity.schwx = schwx.Clone()
            newEntity.schwy = schwy.Clone()
            newEntity.preistab = preistab.Clone()
            ' Array.Copy on Byte values copies the values themselves, so the two records do not
            ' share sIdNr or sIdWo contents.
            Array.Copy(sIdNr, newEntity.sIdNr, sIdNr.Length)
            Array.Copy(sIdWo, newEntity.sIdWo, sIdWo.Length)
            newEntity.sModusAuf = sModusAuf
            newEntity.sAufschlag = sAufschlag.Clone()
            newEntity.iGriffsitz = iGriffsitz.Clone()
            newEntity.sGriffsitz = sGriffsitz.Clone()
            Utility.Clone(iStVar, newEntity.iStVar)
            newEntity.sFrei = sFrei.Clone()
            newEntity.sFlgtypErg = sFlgtypErg.Clone()
            newEntity.sPreistabErg = sPreistabErg.Clone()
            newEntity.iNrER = iNrER.Clone()
            newEntity.iWoEckigRund = iWoEckigRund.Clone()
            newEntity.iModusEckigRund = iModusEckigRund.Clone()
            newEntity.sStichEckigRund = sStichEckigRund.Clone()
            newEntity.sBesHersteller = sBesHersteller.Clone()
            newEntity.eGriffsitz = eGriffsitz.Clone()
            newEntity.sGriff = sGriff.Clone()
            ' sPrfcontainer is cloned through its property here, unlike in Deserialize, so this
            ' assignment does pass the null check.
            newEntity.sPrfcontainer = sPrfcontainer.Clone()
            newEntity.sSystemVariante = sSystemVariante.Clone()
            newEntity.iLaufSpur = iLaufSpur.Clone()
            newEntity.sPivotmass = sPivotmass.Clone()

            ' The new record went through the default constructor, so Initialize ran on its arrays
            ' before the copies above overwrote their contents.
            Return newEntity

        End Function

#End Region

#Region "Serialize Methods"

        ''' <summary>
        ''' Adds one Utility.SizeOf term per field, in the same order as Serialize, so the two lists
        ''' can be compared line by line.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' This must count the same fields as Serialize, because Serialize sizes its stream
            ' from this total.
            Dim ret As Integer = 0
            ret += Utility.SizeOf(kzstulp)
            ret += Utility.SizeOf(ebene)
            ret += Utility.SizeOf(rang)
            ret += Utility.SizeOf(webvon)
            ret += Utility.SizeOf(webbis)
            ret += Utility.SizeOf(sebvon)
            ret += Utility.SizeOf(sebbis)

            ret += Utility.SizeOf(flgtyp)
            ' Each array is passed whole, so one term covers all of its entries. The lengths
            ' measured are 1 for flgsystem, 2 for anzsch and fuptr, and 4 for sIdNr, sIdWo and
            ' iStVar.
            ret += Utility.SizeOf(flgsystem)
            ret += Utility.SizeOf(sRest)
            ret += Utility.SizeOf(anzsch)
            ret += Utility.SizeOf(fuptr)
            ret += Utility.SizeOf(beschlag)
            ret += Utility.SizeOf(schwx)
            ret += Utility.SizeOf(schwy)
            ret += Utility.SizeOf(preistab)
            ret += Utility.SizeOf(sIdNr)
            ret += Utility.SizeOf(sIdWo)
            ret += Utility.SizeOf(sModusAuf)
            ret += Utility.SizeOf(sAufschlag)
            ret += Utility.SizeOf(iGriffsitz)
            ret += Utility.SizeOf(sGriffsitz)
            ret += Utility.SizeOf(iStVar)
            ret += Utility.SizeOf(sFrei)
            ret += Utility.SizeOf(sFlgtypErg)
            ret += Utility.SizeOf(sPreistabErg)
            ret += Utility.SizeOf(iNrER)
            ret += Utility.SizeOf(iWoEckigRund)
            ret += Utility.SizeOf(iModusEckigRund)
            ret += Utility.SizeOf(sStichEckigRund)
            ret += Utility.SizeOf(sBesHersteller)
            ret += Utility.SizeOf(eGriffsitz)
            ret += Utility.SizeOf(sGriff)
            ' Reads sPrfcontainer through its property, as Serialize and Clone do. Only
            ' Deserialize uses the field directly.
            ret += Utility.SizeOf(sPrfcontainer)
            ret += Utility.SizeOf(sSystemVariante)
            ret += Utility.SizeOf(iLaufSpur)
            ret += Utility.SizeOf(sPivotmass)


            Return ret
        End Function
        ''' <summary>
        ''' Turns each field into bytes with Utility.Serialize and appends them to the stream. It
        ''' only reads the record's fields and leaves the record unchanged.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The capacity comes from SizeOf, so a field written below must also be counted there.
            Dim objStream As New ArchiveStream(SizeOf)
            Dim Transformation As Byte() = Nothing

            Try
                ' This write order defines the byte layout, and Deserialize reads the fields back
                ' in the same order.
                objStream.WriteBytes(Utility.Serialize(kzstulp))
                objStream.WriteBytes(Utility.Serialize(ebene))
                objStream.WriteBytes(Utility.Serialize(rang))
                objStream.WriteBytes(Utility.Serialize(webvon))
                objStream.WriteBytes(Utility.Serialize(webbis))
                objStream.WriteBytes(Utility.Serialize(sebvon))
                objStream.WriteBytes(Utility.Serialize(sebbis))
                objStream.WriteBytes(Utility.Serialize(flgtyp))
                ' The getter returns the live array, so the current entries are written, including
                ' any changes made earlier through the getter.
                objStream.WriteBytes(Utility.Serialize(flgsystem))
                objStream.WriteBytes(Utility.Serialize(sRest))
                objStream.WriteBytes(Utility.Serialize(anzsch))
                objStream.WriteBytes(Utility.Serialize(fuptr))
                objStream.WriteBytes(Utility.Serialize(beschlag))
                objStream.WriteBytes(Utility.Serialize(schwx))
                objStream.WriteBytes(Utility.Serialize(schwy))
                objStream.WriteBytes(Utility.Serialize(preistab))
                ' sIdNr and sIdWo are written as Byte arrays. flgsystem, anzsch, fuptr and iStVar
                ' are arrays of ByteN objects, and each passes its own array type to
                ' Utility.Serialize.
                objStream.WriteBytes(Utility.Serialize(sIdNr))
                objStream.WriteBytes(Utility.Serialize(sIdWo))
                objStream.WriteBytes(Utility.Serialize(sModusAuf))
                objStream.WriteBytes(Utility.Serialize(sAufschlag))
                objStream.WriteBytes(Utility.Serialize(iGriffsitz))
                objStream.WriteBytes(Utility.Serialize(sGriffsitz))
                objStream.WriteBytes(Utility.Serialize(iStVar))
                objStream.WriteBytes(Utility.Serialize(sFrei))
                objStream.WriteBytes(Utility.Serialize(sFlgtypErg))
                objStream.WriteBytes(Utility.Serialize(sPreistabErg))
                objStream.WriteBytes(Utility.Serialize(iNrER))
                objStream.WriteBytes(Utility.Serialize(iWoEckigRund))
                objStream.WriteBytes(Utility.Serialize(iModusEckigRund))
                objStream.WriteBytes(Utility.Serialize(sStichEckigRund))
                objStream.WriteBytes(Utility.Serialize(sBesHersteller))
                objStream.WriteBytes(Utility.Serialize(eGriffsitz))
                objStream.WriteBytes(Utility.Serialize(sGriff))
                ' This is the 34th write, which matches the place where Deserialize reads the same
                ' field through m_sPrfcontainer.
                objStream.WriteBytes(Utility.Serialize(sPrfcontainer))
                objStream.WriteBytes(Utility.Serialize(sSystemVariante))
                objStream.WriteBytes(Utility.Serialize(iLaufSpur))
                objStream.WriteBytes(Utility.Serialize(sPivotmass))

                ' ToArray runs only after all 37 writes. If a write throws, the stream is closed
                ' and the exception propagates, so nothing is returned.
                Transformation = objStream.ToArray()
            Finally
                ' Flush and Close also run on the success path, after ToArray has already taken
                ' the bytes.
                objStream.Flush()
                objStream.Close()
            End Try
            ' This line is reached only when the Try block finishes, so Transformation here always
            ' holds the result of ToArray.
            Return Transformation
        End Function
#End Region

    End Class
End Namespace
