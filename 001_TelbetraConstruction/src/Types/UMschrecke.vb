' Holds one fixed-layout record of twenty fields, seventeen single values and three fixed-length
' arrays, and converts it to bytes and back. Serialize, Deserialize and SizeOf each walk the
' fields in one shared order, and that order is the byte layout. Serialize creates its stream from
' the SizeOf total. Both constructors prepare the arrays before anything reads them. Clone builds
' a new instance field by field through the same properties. Setters reject Nothing and keep array
' lengths fixed, so no field ever becomes Nothing.
Option Explicit On
Option Strict On

Imports Telbetra.ApplicationServices
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class UMschrecke
        Implements ISimpleCloneable(Of UMschrecke)
        Implements ITransformable

        ''' <summary>
        ''' Every single-value field starts as a new instance, so its getter never returns Nothing
        ''' at first. The null-checking setters below keep it that way afterwards.
        ''' </summary>
        Private m_enr As New Byte2
        Private m_eckax As New Byte2
        Private m_eckay As New Byte2
        ''' <summary>
        ''' This is the only Byte2S field. UMschreckeX keeps the same position with a Byte2, so this
        ''' is one of the two places where the two layouts differ.
        ''' </summary>
        Private m_erftyp As New Byte2S
        Private m_anzein As New Byte2
        ''' <summary>
        ''' VB sizes arrays by upper bound, so m_smit(1) holds 2 elements. Those elements start as
        ''' Nothing until the constructor passes the array to Utility.Initialize.
        ''' </summary>
        Private m_smit(1) As Byte2
        ''' <summary>
        ''' Upper bound 2, so this holds 3 Byte5 elements.
        ''' </summary>
        Private m_mass(2) As Byte5
        Private m_weax As New Byte2
        Private m_weay As New Byte2
        Private m_wsw As New Byte2
        Private m_wew As New Byte2
        Private m_bznr As New Byte2
        Private m_berechnung As New Byte2
        Private m_bezug As New Byte2
        Private m_offset As New Byte2
        Private m_richtungAX As New Byte2
        Private m_richtungY As New Byte2
        Private m_anzpara As New Byte2
        ''' <summary>
        ''' Upper bound 4, so this holds 5 elements.
        ''' </summary>
        Private m_para(4) As Byte2
        Private m_pausw As New Byte2
        ''' <summary>
        ''' Returned by Version. Serialize does not write it into the bytes, so the byte layout
        ''' carries no version marker of its own.
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' All three arrays go through Utility.Initialize here. As a result, Deserialize, Clone,
        ''' SizeOf and Serialize work on prepared arrays rather than freshly declared ones.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Utility.Initialize(Of Byte2)(Me.smit)
            Utility.Initialize(Of Byte5)(Me.mass)
            Utility.Initialize(Of Byte2)(Me.para)
        End Sub

        ''' <summary>
        ''' Chains to the parameterless constructor first, so the arrays are prepared before
        ''' Deserialize reads into them. The bytes must follow the field order that Serialize
        ''' writes.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.New()
            Me.Deserialize(transformation)
        End Sub

        ''' <summary>
        ''' The getter hands out the stored reference itself, so changes made through it affect this
        ''' instance. The setter replaces the reference and throws ArgumentNullException for
        ''' Nothing. The other single-value properties below follow the same pattern.
        ''' </summary>
        Public Property enr() As Byte2
            Get
                Return Me.m_enr
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_enr = value
            End Set
        End Property

        Public Property eckax() As Byte2
            Get
                Return Me.m_eckax
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_eckax = value
            End Set
        End Property

        Public Property eckay() As Byte2
            Get
                Return Me.m_eckay
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_eckay = value
            End Set
        End Property

        Public Property erftyp() As Byte2S
            Get
                Return Me.m_erftyp
            End Get
            Set(ByVal value As Byte2S)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_erftyp = value
            End Set
        End Property

        Public Property anzein() As Byte2
            Get
                Return Me.m_anzein
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_anzein = value
            End Set
        End Property

        ''' <summary>
        ''' The array itself is never replaced. The setter requires exactly 2 elements and copies
        ''' the element references into the existing array with Array.Copy. A 3-element value throws
        ''' ArgumentOutOfRangeException before anything is copied. The getter returns that same
        ''' internal array, so callers can change its elements directly.
        ''' </summary>
        Public Property smit() As Byte2()
            Get
                Return Me.m_smit
            End Get
            Set(ByVal value As Byte2())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_smit.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_smit, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same fixed-length rule as smit, here for exactly 3 elements; any other length throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Property mass() As Byte5()
            Get
                Return Me.m_mass
            End Get
            Set(ByVal value As Byte5())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_mass.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_mass, value.Length)
            End Set
        End Property

        Public Property weax() As Byte2
            Get
                Return Me.m_weax
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_weax = value
            End Set
        End Property

        Public Property weay() As Byte2
            Get
                Return Me.m_weay
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_weay = value
            End Set
        End Property

        Public Property wsw() As Byte2
            Get
                Return Me.m_wsw
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_wsw = value
            End Set
        End Property

        Public Property wew() As Byte2
            Get
                Return Me.m_wew
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_wew = value
            End Set
        End Property

        Public Property bznr() As Byte2
            Get
                Return Me.m_bznr
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_bznr = value
            End Set
        End Property

        Public Property berechnung() As Byte2
            Get
                Return Me.m_berechnung
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_berechnung = value
            End Set
        End Property

        Public Property bezug() As Byte2
            Get
                Return Me.m_bezug
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_bezug = value
            End Set
        End Property

        Public Property offset() As Byte2
            Get
                Return Me.m_offset
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_offset = value
            End Set
        End Property

        Public Property richtungAX() As Byte2
            Get
                Return Me.m_richtungAX
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_richtungAX = value
            End Set
        End Property

        Public Property richtungY() As Byte2
            Get
                Return Me.m_richtungY
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_richtungY = value
            End Set
        End Property

        Public Property anzpara() As Byte2
            Get
                Return Me.m_anzpara
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_anzpara = value
            End Set
        End Property

        ''' <summary>
        ''' Same fixed-length copy as smit, here for exactly 5 elements. A 4-element value throws
        ''' and leaves the stored elements unchanged.
        ''' </summary>
        Public Property para() As Byte2()
            Get
                Return Me.m_para
            End Get
            Set(ByVal value As Byte2())
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                If (Me.m_para.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_para, value.Length)
            End Set
        End Property

        Public Property pausw() As Byte2
            Get
                Return Me.m_pausw
            End Get
            Set(ByVal value As Byte2)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_pausw = value
            End Set
        End Property

#Region "ITransformable-Implementation"

        ''' <summary>
        ''' Always 1, taken from s_Version, so the value is the same for every instance.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Reads the fields from the byte array in exactly the order Serialize writes them.
        ''' Reordering either list, or adding a field to only one of them, shifts every later field.
        ''' The arrays keep the lengths the constructor gave them. The Finally block flushes and
        ''' closes the stream whether or not a read throws.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim memory As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(memory, Me.enr)
                Utility.Deserialize(memory, Me.eckax)
                Utility.Deserialize(memory, Me.eckay)
                Utility.Deserialize(memory, Me.erftyp)
                Utility.Deserialize(memory, Me.anzein)
                ' The three arrays are read at the same positions where Serialize writes them:
                ' smit and mass after anzein, and para after anzpara.
                Utility.Deserialize(memory, Me.smit)
                Utility.Deserialize(memory, Me.mass)
                Utility.Deserialize(memory, Me.weax)
                Utility.Deserialize(memory, Me.weay)
                Utility.Deserialize(memory, Me.wsw)
                Utility.Deserialize(memory, Me.wew)
                Utility.Deserialize(memory, Me.bznr)
                Utility.Deserialize(memory, Me.berechnung)
                Utility.Deserialize(memory, Me.bezug)
                Utility.Deserialize(memory, Me.offset)
                Utility.Deserialize(memory, Me.richtungAX)
                Utility.Deserialize(memory, Me.richtungY)
                Utility.Deserialize(memory, Me.anzpara)
                Utility.Deserialize(memory, Me.para)
                Utility.Deserialize(memory, Me.pausw)
            Finally
                memory.Flush()
                memory.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable(Of UMschrecke)-Implementation"

        ''' <summary>
        ''' Builds a fresh instance whose constructor has already prepared its arrays. Each single
        ''' value is assigned the result of that field's own Clone through the null-checking
        ''' setters. The result never holds this instance's arrays.
        ''' </summary>
        Public Function Clone() As UMschrecke Implements ISimpleCloneable(Of UMschrecke).Clone
            Dim result As New UMschrecke
            result.enr = Me.enr.Clone
            result.eckax = Me.eckax.Clone
            result.eckay = Me.eckay.Clone
            result.erftyp = Me.erftyp.Clone
            result.anzein = Me.anzein.Clone
            ' smit, mass and para go through Utility.Clone into the result's own arrays instead of
            ' through a setter. The setter would only Array.Copy these element references, leaving
            ' both instances sharing them.
            Utility.Clone(Me.smit, result.smit)
            Utility.Clone(Me.mass, result.mass)
            result.weax = Me.weax.Clone
            result.weay = Me.weay.Clone
            result.wsw = Me.wsw.Clone
            result.wew = Me.wew.Clone
            result.bznr = Me.bznr.Clone
            result.berechnung = Me.berechnung.Clone
            result.bezug = Me.bezug.Clone
            result.offset = Me.offset.Clone
            result.richtungAX = Me.richtungAX.Clone
            result.richtungY = Me.richtungY.Clone
            result.anzpara = Me.anzpara.Clone
            Utility.Clone(Me.para, result.para)
            result.pausw = Me.pausw.Clone

            Return result
        End Function

#End Region

#Region "Utility"

        ''' <summary>
        ''' Adds up Utility.SizeOf for every field in the same order Serialize writes them.
        ''' Serialize creates its stream from this total, so a field added to or removed from
        ''' Serialize must change here as well.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim result As Integer
            result += Utility.SizeOf(Me.enr)
            result += Utility.SizeOf(Me.eckax)
            result += Utility.SizeOf(Me.eckay)
            result += Utility.SizeOf(Me.erftyp)
            result += Utility.SizeOf(Me.anzein)
            result += Utility.SizeOf(Me.smit)
            result += Utility.SizeOf(Me.mass)
            result += Utility.SizeOf(Me.weax)
            result += Utility.SizeOf(Me.weay)
            result += Utility.SizeOf(Me.wsw)
            result += Utility.SizeOf(Me.wew)
            result += Utility.SizeOf(Me.bznr)
            result += Utility.SizeOf(Me.berechnung)
            result += Utility.SizeOf(Me.bezug)
            result += Utility.SizeOf(Me.offset)
            result += Utility.SizeOf(Me.richtungAX)
            result += Utility.SizeOf(Me.richtungY)
            result += Utility.SizeOf(Me.anzpara)
            result += Utility.SizeOf(Me.para)
            result += Utility.SizeOf(Me.pausw)

            Return result
        End Function

        ''' <summary>
        ''' Writes each field as Utility.Serialize output appended with WriteBytes, in the order
        ''' Deserialize reads, then returns the stream contents. If any write throws, the Finally
        ''' block still flushes and closes the stream and the exception propagates, so no partial
        ''' array is returned.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' SizeOf is evaluated once here, from the current field values, before any write takes
            ' place.
            Dim memory As New ArchiveStream(Me.SizeOf)
            Dim result As Byte() = Nothing

            Try
                memory.WriteBytes(Utility.Serialize(Me.enr))
                memory.WriteBytes(Utility.Serialize(Me.eckax))
                memory.WriteBytes(Utility.Serialize(Me.eckay))
                memory.WriteBytes(Utility.Serialize(Me.erftyp))
                memory.WriteBytes(Utility.Serialize(Me.anzein))
                memory.WriteBytes(Utility.Serialize(Me.smit))
                memory.WriteBytes(Utility.Serialize(Me.mass))
                memory.WriteBytes(Utility.Serialize(Me.weax))
                memory.WriteBytes(Utility.Serialize(Me.weay))
                memory.WriteBytes(Utility.Serialize(Me.wsw))
                memory.WriteBytes(Utility.Serialize(Me.wew))
                memory.WriteBytes(Utility.Serialize(Me.bznr))
                memory.WriteBytes(Utility.Serialize(Me.berechnung))
                memory.WriteBytes(Utility.Serialize(Me.bezug))
                memory.WriteBytes(Utility.Serialize(Me.offset))
                memory.WriteBytes(Utility.Serialize(Me.richtungAX))
                memory.WriteBytes(Utility.Serialize(Me.richtungY))
                memory.WriteBytes(Utility.Serialize(Me.anzpara))
                memory.WriteBytes(Utility.Serialize(Me.para))

                ' pausw is the last field written, matching its last place in Deserialize and
                ' SizeOf.
                memory.WriteBytes(Utility.Serialize(Me.pausw))

                ' ToArray is taken inside the Try, before Finally closes the stream.
                result = memory.ToArray
            Finally
                memory.Flush()
                memory.Close()
            End Try

            Return result
        End Function

#End Region

    End Class

End Namespace
