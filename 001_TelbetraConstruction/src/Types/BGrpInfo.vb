' Holds four record classes, each cloneable through ISimpleCloneable. Clone builds a fresh
' instance and copies the values into it, so the copy shares no arrays and no fixed string with
' its source. Array properties keep one backing array for the object's whole life: setters copy
' values into it, and getters hand it out directly. Only Biegeteilsammlung converts to and from
' bytes, and its Serialize and Deserialize must touch the same fields in the same order.
Option Explicit On
Option Strict On

Imports Telbetra.Construction.Text

Namespace Types

    ''' <summary>
    ''' BGrpInfo has scalar fields and six two-element arrays. Each array is created once by its
    ''' field declaration and is never replaced, so a reference taken from a getter stays tied to
    ''' this instance.
    ''' </summary>
    Public NotInheritable Class BGrpInfo
        Implements ISimpleCloneable(Of BGrpInfo)

        Private m_eBreite As Single
        Private m_iWas As Short
        Private m_iIdx As Short
        Private m_iStdPtr As Short
        ''' <summary>
        ''' Upper bound 1 gives this array, and every array field below, exactly two elements at
        ''' indices 0 and 1. The array setters depend on that fixed length.
        ''' </summary>
        Private m_iAnzStirn(1) As Short
        Private m_iLage(1) As Short
        Private m_iVbArt(1) As Short
        Private m_iStckArt(1) As Short
        Private m_iWasVb As Short
        Private m_iIdxVb As Short
        Private m_iFeldNrVb As Short
        Private m_bVerbundVb As Boolean
        Private m_iLageVb(1) As Short
        Private m_bEvAnBld(1) As Boolean

        ''' <summary>
        ''' Each array is passed to Utility.Initialize with a zero or False value. The getter
        ''' returns the backing field itself, so the call works on the instance's own storage.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(iAnzStirn, 0S)
            Utility.Initialize(iLage, 0S)
            Utility.Initialize(iVbArt, 0S)
            Utility.Initialize(iStckArt, 0S)
            Utility.Initialize(iLageVb, 0S)
            Utility.Initialize(bEvAnBld, False)
        End Sub

        Public Property eBreite As Single
            Get
                Return Me.m_eBreite
            End Get
            Set(value As Single)
                Me.m_eBreite = value
            End Set
        End Property

        Public Property iWas As Short
            Get
                Return Me.m_iWas
            End Get
            Set(value As Short)
                Me.m_iWas = value
            End Set
        End Property

        Public Property iIdx As Short
            Get
                Return Me.m_iIdx
            End Get
            Set(value As Short)
                Me.m_iIdx = value
            End Set
        End Property

        Public Property iStdPtr As Short
            Get
                Return Me.m_iStdPtr
            End Get
            Set(value As Short)
                Me.m_iStdPtr = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the backing array itself, not a copy. A caller writing iAnzStirn(0) =
        ''' 5 changes this object directly.
        ''' </summary>
        Public Property iAnzStirn As Short()
            Get
                Return Me.m_iAnzStirn
            End Get
            Set(value As Short())
                ' Nothing is rejected before any element is touched, so the old contents stay
                ' intact.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only a two-element array is accepted. A three-element or empty array throws,
                ' because the backing storage is never resized.
                If (Me.m_iAnzStirn.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                ' Values are copied into the existing array rather than keeping the caller's
                ' reference. Later edits to the caller's array therefore do not reach this object.
                System.Array.Copy(value, Me.m_iAnzStirn, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same contract as iAnzStirn: the getter returns the live array, and the setter makes a
        ''' length-checked copy.
        ''' </summary>
        Public Property iLage As Short()
            Get
                Return Me.m_iLage
            End Get
            Set(value As Short())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_iLage.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, Me.m_iLage, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same null and length checks apply. A rejected value leaves both stored elements
        ''' unchanged.
        ''' </summary>
        Public Property iVbArt As Short()
            Get
                Return Me.m_iVbArt
            End Get
            Set(value As Short())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_iVbArt.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, Me.m_iVbArt, value.Length)
            End Set
        End Property

        Public Property iStckArt As Short()
            Get
                Return Me.m_iStckArt
            End Get
            Set(value As Short())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_iStckArt.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, Me.m_iStckArt, value.Length)
            End Set
        End Property

        Public Property iWasVb As Short
            Get
                Return Me.m_iWasVb
            End Get
            Set(value As Short)
                Me.m_iWasVb = value
            End Set
        End Property

        Public Property iIdxVb As Short
            Get
                Return Me.m_iIdxVb
            End Get
            Set(value As Short)
                Me.m_iIdxVb = value
            End Set
        End Property

        Public Property iFeldNrVb As Short
            Get
                Return Me.m_iFeldNrVb
            End Get
            Set(value As Short)
                Me.m_iFeldNrVb = value
            End Set
        End Property

        Public Property bVerbundVb As Boolean
            Get
                Return Me.m_bVerbundVb
            End Get
            Set(value As Boolean)
                Me.m_bVerbundVb = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the same copy-in rule, so iLageVb always holds two elements.
        ''' </summary>
        Public Property iLageVb As Short()
            Get
                Return Me.m_iLageVb
            End Get
            Set(value As Short())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_iLageVb.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, Me.m_iLageVb, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Boolean counterpart of the Short arrays, with the same null and length checks. Its two
        ''' flags receive False from the constructor.
        ''' </summary>
        Public Property bEvAnBld As Boolean()
            Get
                Return Me.m_bEvAnBld
            End Get
            Set(value As Boolean())
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                If (Me.m_bEvAnBld.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                System.Array.Copy(value, Me.m_bEvAnBld, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Scalars are assigned through the properties. Arrays are copied element by element into
        ''' the new instance's own two-element arrays, so editing the clone's arrays never changes
        ''' this instance.
        ''' </summary>
        Public Function Clone() As BGrpInfo Implements ISimpleCloneable(Of BGrpInfo).Clone
            ' The new instance already owns its arrays from its field declarations and
            ' constructor. The Array.Copy calls below fill those arrays.
            Dim clonedInstance As New BGrpInfo()

            clonedInstance.eBreite = Me.eBreite
            clonedInstance.iWas = Me.iWas
            clonedInstance.iIdx = Me.iIdx
            clonedInstance.iStdPtr = Me.iStdPtr
            ' Copying into the array returned by the clone's getter writes the clone's own storage
            ' directly, bypassing the setter. The lengths match anyway, since both arrays have two
            ' elements.
            System.Array.Copy(Me.iAnzStirn, clonedInstance.iAnzStirn, Me.iAnzStirn.Length)
            System.Array.Copy(Me.iLage, clonedInstance.iLage, Me.iLage.Length)
            System.Array.Copy(Me.iVbArt, clonedInstance.iVbArt, Me.iVbArt.Length)
            System.Array.Copy(Me.iStckArt, clonedInstance.iStckArt, Me.iStckArt.Length)
            clonedInstance.iWasVb = Me.iWasVb
            clonedInstance.iIdxVb = Me.iIdxVb
            clonedInstance.iFeldNrVb = Me.iFeldNrVb
            clonedInstance.bVerbundVb = Me.bVerbundVb
            System.Array.Copy(Me.iLageVb, clonedInstance.iLageVb, Me.iLageVb.Length)
            System.Array.Copy(Me.bEvAnBld, clonedInstance.bEvAnBld, Me.bEvAnBld.Length)

            Return clonedInstance
        End Function

    End Class

    ''' <summary>
    ''' Holds five independent Single values with no validation. Any value, including a negative one
    ''' or NaN, is stored exactly as given.
    ''' </summary>
    Public NotInheritable Class BGrpStirnSeite
        Implements ISimpleCloneable(Of BGrpStirnSeite)

        Private m_eGP As Single
        Private m_eZugabe As Single
        Private m_eGF As Single
        Private m_eFF As Single
        Private m_eBL As Single
        Public Property eGP As Single
            Get
                Return Me.m_eGP
            End Get
            Set(value As Single)
                Me.m_eGP = value
            End Set
        End Property

        Public Property eZugabe As Single
            Get
                Return Me.m_eZugabe
            End Get
            Set(value As Single)
                Me.m_eZugabe = value
            End Set
        End Property

        Public Property eGF As Single
            Get
                Return Me.m_eGF
            End Get
            Set(value As Single)
                Me.m_eGF = value
            End Set
        End Property

        Public Property eFF As Single
            Get
                Return Me.m_eFF
            End Get
            Set(value As Single)
                Me.m_eFF = value
            End Set
        End Property

        Public Property eBL As Single
            Get
                Return Me.m_eBL
            End Get
            Set(value As Single)
                Me.m_eBL = value
            End Set
        End Property

        ''' <summary>
        ''' Every member is a value type, so the object initializer produces a fully separate copy.
        ''' </summary>
        Public Function Clone() As BGrpStirnSeite Implements ISimpleCloneable(Of BGrpStirnSeite).Clone
            Return New BGrpStirnSeite() With {
                .eGP = Me.eGP,
                .eZugabe = Me.eZugabe,
                .eGF = Me.eGF,
                .eFF = Me.eFF,
                .eBL = Me.eBL
            }
        End Function
    End Class

    ''' <summary>
    ''' The only reference-type member is the fixed-length profile number. All other members are
    ''' value types and are copied as they are.
    ''' </summary>
    Public NotInheritable Class Biegeteilbestimmung
        Implements ISimpleCloneable(Of Biegeteilbestimmung)

        Private m_bGesperrt As Boolean
        Private m_lLSPnr As Integer
        Private m_sTyp As Char
        ''' <summary>
        ''' Created with length 20. That length holds for the object's lifetime, because the setter
        ''' rebuilds each incoming value at the current length.
        ''' </summary>
        Private m_sProfilNr As New FixedString(20)
        Private m_eLaenge As Single
        Private m_eStange As Single
        Private m_eWinkelA As Single
        Private m_eWinkelE As Single
        Private m_iBogenNr As Short
        Private m_iBgrpNr As Short

        Public Property bGesperrt As Boolean
            Get
                Return Me.m_bGesperrt
            End Get
            Set(value As Boolean)
                Me.m_bGesperrt = value
            End Set
        End Property

        Public Property lLSPnr As Integer
            Get
                Return Me.m_lLSPnr
            End Get
            Set(value As Integer)
                Me.m_lLSPnr = value
            End Set
        End Property

        Public Property sTyp As Char
            Get
                Return Me.m_sTyp
            End Get
            Set(value As Char)
                Me.m_sTyp = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored FixedString instance itself, not a copy.
        ''' </summary>
        Public Property sProfilNr As FixedString
            Get
                Return Me.m_sProfilNr
            End Get
            Set(value As FixedString)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If
                ' The incoming value is wrapped in a new FixedString of the existing length, 20,
                ' so the stored length never follows the caller's.
                Me.m_sProfilNr = New FixedString(Me.m_sProfilNr.Length, value)
            End Set
        End Property

        Public Property eLaenge As Single
            Get
                Return Me.m_eLaenge
            End Get
            Set(value As Single)
                Me.m_eLaenge = value
            End Set
        End Property

        Public Property eStange As Single
            Get
                Return Me.m_eStange
            End Get
            Set(value As Single)
                Me.m_eStange = value
            End Set
        End Property

        Public Property eWinkelA As Single
            Get
                Return Me.m_eWinkelA
            End Get
            Set(value As Single)
                Me.m_eWinkelA = value
            End Set
        End Property

        Public Property eWinkelE As Single
            Get
                Return Me.m_eWinkelE
            End Get
            Set(value As Single)
                Me.m_eWinkelE = value
            End Set
        End Property

        Public Property iBogenNr As Short
            Get
                Return Me.m_iBogenNr
            End Get
            Set(value As Short)
                Me.m_iBogenNr = value
            End Set
        End Property

        Public Property iBgrpNr As Short
            Get
                Return Me.m_iBgrpNr
            End Get
            Set(value As Short)
                Me.m_iBgrpNr = value
            End Set
        End Property

        ''' <summary>
        ''' sProfilNr is cloned first and then passes through the setter, which rebuilds it at
        ''' length 20. The other nine members are plain value copies.
        ''' </summary>
        Public Function Clone() As Biegeteilbestimmung Implements ISimpleCloneable(Of Biegeteilbestimmung).Clone
            Return New Biegeteilbestimmung() With {
                .bGesperrt = Me.bGesperrt,
                .lLSPnr = Me.lLSPnr,
                .sTyp = Me.sTyp,
                .sProfilNr = Me.sProfilNr.Clone,
                .eLaenge = Me.eLaenge,
                .eStange = Me.eStange,
                .eWinkelA = Me.eWinkelA,
                .eWinkelE = Me.eWinkelE,
                .iBogenNr = Me.iBogenNr,
                .iBgrpNr = Me.iBgrpNr
            }
        End Function
    End Class

    ''' <summary>
    ''' Two-field record that can also round-trip through a byte array via ITransformable.
    ''' </summary>
    Public NotInheritable Class Biegeteilsammlung
        Implements ISimpleCloneable(Of Biegeteilsammlung)
        Implements ITransformable

        Private m_iIdx As Short
        Private m_sAnhang As Char

        ''' <summary>
        ''' Returned by Version. Serialize writes no version marker into the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills the fields from bytes in the layout Serialize produces, by calling Deserialize.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        Public Property iIdx As Short
            Get
                Return Me.m_iIdx
            End Get
            Set(value As Short)
                Me.m_iIdx = value
            End Set
        End Property

        Public Property sAnhang As Char
            Get
                Return Me.m_sAnhang
            End Get
            Set(value As Char)
                Me.m_sAnhang = value
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return Biegeteilsammlung.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads iIdx and then sAnhang, the same order Serialize writes them. Swapping the order on
        ''' either side would misread the bytes.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim archive As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archive, Me.iIdx)
                Utility.Deserialize(archive, Me.sAnhang)
            Finally
                ' Flush and Close run even when a read throws, so the archive is closed before the
                ' exception propagates.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

        Public Function Clone() As Biegeteilsammlung Implements ISimpleCloneable(Of Biegeteilsammlung).Clone
            Return New Biegeteilsammlung() With {
                .iIdx = Me.iIdx,
                .sAnhang = Me.sAnhang
            }
        End Function

        ''' <summary>
        ''' Adds up the encoded size of each field written by Serialize, and Serialize uses the
        ''' total as the archive's starting size. A field added to Serialize must be added here as
        ''' well.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                   Utility.SizeOf(Me.iIdx) +
                   Utility.SizeOf(Me.sAnhang)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Sized in advance with SizeOf. The writes then store iIdx followed by sAnhang.
            Dim archive As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim transformation As Byte() = Nothing
            Try
                archive.WriteBytes(Utility.Serialize(Me.iIdx))
                archive.WriteBytes(Utility.Serialize(Me.sAnhang))

                ' ToArray is called inside the Try, so the bytes are captured before Finally
                ' closes the archive.
                transformation = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

            ' Reached only if no write threw, so the result is always the array from ToArray.
            Return transformation
        End Function
    End Class

End Namespace
