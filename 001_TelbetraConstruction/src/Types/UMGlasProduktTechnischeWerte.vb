' Holds seven Byte8 values and one Byte4 value and converts them to and from a flat byte array
' through ITransformable. Every framework method walks the members in declaration order: dUG, dG,
' dSC, dTL, dRL, dRA, dRW and finally iWS. The stream layout is just their encodings concatenated,
' so a member inserted in one method but not the others misaligns every later field. Clone
' produces an independent copy by cloning each wrapper and assigning it through the null-checking
' setters.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
    Public NotInheritable Class UMGlasProduktTechnischeWerte
        Implements ISimpleCloneable(Of UMGlasProduktTechnischeWerte)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' All eight wrappers exist from construction. The getters therefore never return Nothing,
        ''' and a default instance serializes to a complete array.
        ''' </summary>
        Private m_dUG As New Byte8
        Private m_dG As New Byte8
        Private m_dSC As New Byte8
        Private m_dTL As New Byte8
        Private m_dRL As New Byte8
        Private m_dRA As New Byte8
        Private m_dRW As New Byte8
        ''' <summary>
        ''' This is the only Byte4 member, and it is the last one read and written.
        ''' </summary>
        Private m_iWS As New Byte4
#End Region

#Region "Framework Members"
        Private Const s_Version As Integer = 1
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Deserialize runs on the initialized fields. An exception from it leaves the constructor,
        ''' so no partly read instance is returned.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()
            Deserialize(transformation)
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Every setter below follows the same rule: Nothing is refused, and the given object is
        ''' kept by reference rather than copied.
        ''' </summary>
        Public Property dUG() As Byte8
            Get
                Return m_dUG
            End Get
            Set(ByVal value As Byte8)
                ' Without this check, a null field would make SizeOf, Serialize, Deserialize and
                ' Clone fail, because all of them use the field without testing it.
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_dUG = value
            End Set
        End Property

        Public Property dG() As Byte8
            Get
                Return m_dG
            End Get
            Set(ByVal value As Byte8)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_dG = value
            End Set
        End Property

        Public Property dSC() As Byte8
            Get
                Return m_dSC
            End Get
            Set(ByVal value As Byte8)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_dSC = value
            End Set
        End Property

        Public Property dTL() As Byte8
            Get
                Return m_dTL
            End Get
            Set(ByVal value As Byte8)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_dTL = value
            End Set
        End Property

        Public Property dRL() As Byte8
            Get
                Return m_dRL
            End Get
            Set(ByVal value As Byte8)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_dRL = value
            End Set
        End Property

        Public Property dRA() As Byte8
            Get
                Return m_dRA
            End Get
            Set(ByVal value As Byte8)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_dRA = value
            End Set
        End Property

        Public Property dRW() As Byte8
            Get
                Return m_dRW
            End Get
            Set(ByVal value As Byte8)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_dRW = value
            End Set
        End Property

        ''' <summary>
        ''' This property is typed Byte4, so its setter accepts a different wrapper type than the
        ''' seven Byte8 properties above it.
        ''' </summary>
        Public Property iWS() As Byte4
            Get
                Return m_iWS
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                m_iWS = value
            End Set
        End Property
#End Region

#Region "Framework Methods"
        ''' <summary>
        ''' Reports 1 through ITransformable. Serialize and Deserialize neither write nor check this
        ''' value.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ar As New ArchiveStream(transformation)
            Try
                ' Casting to ITransformable yields an expression rather than the property itself,
                ' so each read can only fill the existing wrapper in place.
                Utility.Deserialize(ar, CType(dUG, ITransformable))
                Utility.Deserialize(ar, CType(dG, ITransformable))
                Utility.Deserialize(ar, CType(dSC, ITransformable))
                Utility.Deserialize(ar, CType(dTL, ITransformable))
                Utility.Deserialize(ar, CType(dRL, ITransformable))
                Utility.Deserialize(ar, CType(dRA, ITransformable))
                Utility.Deserialize(ar, CType(dRW, ITransformable))
                ' iWS is read last, matching its position in Serialize and SizeOf.
                Utility.Deserialize(ar, CType(iWS, ITransformable))
            Finally
                ' Closing happens in Finally, so the stream is released even when a read throws.
                ' Members read before the failure keep what they read.
                ar.Flush()
                ar.Close()
            End Try
        End Sub

        Public Function Clone() As UMGlasProduktTechnischeWerte Implements ISimpleCloneable(Of UMGlasProduktTechnischeWerte).Clone
            ' Each wrapper is cloned before assignment, so later changes to the copy's members
            ' leave this instance untouched.
            Return New UMGlasProduktTechnischeWerte() With {.dUG = dUG.Clone,
                                                            .dG = dG.Clone,
                                                            .dSC = dSC.Clone,
                                                            .dTL = dTL.Clone,
                                                            .dRL = dRL.Clone,
                                                            .dRA = dRA.Clone,
                                                            .dRW = dRW.Clone,
                                                            .iWS = iWS.Clone}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim ret As Integer = 0
            ' SizeOf sums the eight member sizes, and Serialize passes the result to the
            ' ArchiveStream it writes into.
            ret += Utility.SizeOf(CType(dUG, ITransformable))
            ret += Utility.SizeOf(CType(dG, ITransformable))
            ret += Utility.SizeOf(CType(dSC, ITransformable))
            ret += Utility.SizeOf(CType(dTL, ITransformable))
            ret += Utility.SizeOf(CType(dRL, ITransformable))
            ret += Utility.SizeOf(CType(dRA, ITransformable))
            ret += Utility.SizeOf(CType(dRW, ITransformable))
            ret += Utility.SizeOf(CType(iWS, ITransformable))
            Return ret
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ret As Byte() = Nothing
            Dim ar As New ArchiveStream(SizeOf())
            Try
                ar.WriteBytes(Utility.Serialize(CType(dUG, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(dG, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(dSC, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(dTL, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(dRL, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(dRA, ITransformable)))
                ar.WriteBytes(Utility.Serialize(CType(dRW, ITransformable)))
                ' iWS is written last, mirroring the read order in Deserialize.
                ar.WriteBytes(Utility.Serialize(CType(iWS, ITransformable)))

                ' ToArray is taken inside Try, before Finally closes the stream.
                ret = ar.ToArray
            Finally
                ar.Flush()
                ar.Close()
            End Try
            Return ret
        End Function
#End Region

    End Class
End Namespace
