Option Strict On
Option Explicit On
Option Infer Off 

Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Plain set of counters for one system. There is no constructor, so every value starts at 0.
    ''' The setters store any value of their type without checks. This class has no byte form; Clone
    ''' is its only copy path.
    ''' </summary>
    Public NotInheritable Class THSzaehler
        Implements ISimpleCloneable(Of THSzaehler)

#Region "Memberdeklarationen"

        ''' <summary>
        ''' The fifty fields below are declared in the same order as their properties and as the
        ''' assignments in Clone, which makes a side-by-side check of the copy easy. Inside this
        ''' class each field is read and written only through its own property.
        ''' </summary>
        Private m_fsys As Short
        Private m_feins As Short
        Private m_iSerie As Short
        Private m_evsys As Short
        Private m_vssys As Short
        Private m_sprvar As Short
        Private m_iSerieVar As Short
        Private m_spr456 As Short
        Private m_iSteg As Short
        Private m_wisch As Short
        Private m_bldq As Short
        Private m_aufdq As Short
        Private m_evq As Short
        Private m_sprq As Short
        Private m_sprgq As Short
        Private m_sprrq As Short
        Private m_flgq As Short
        Private m_iNFvar As Short
        ''' <summary>
        ''' No field is derived from another and no setter touches more than its own field. The
        ''' counters can therefore be set in any order, and a reader always gets exactly what was
        ''' last stored for each one, for example blda and bldi are independent of each other.
        ''' </summary>
        Private m_blda As Short
        Private m_bldi As Short
        Private m_aufdi As Short
        Private m_evp As Short
        Private m_flga As Short
        Private m_feinla As Short
        Private m_flgi As Short
        Private m_sprra As Short
        Private m_sprri As Short
        Private m_eckvb As Short
        Private m_feckvb As Short
        Private m_iHorn As Short
        Private m_iHornAkt As Short
        Private m_zprof As Short
        Private m_iZusQS As Short
        Private m_stulp As Short
        Private m_vgltab As Short
        Private m_iFarbeAlu As Short
        Private m_iRS As Short
        Private m_iGH As Short
        Private m_iST As Short
        Private m_iKantK As Short
        Private m_iKantD As Short
        ''' <summary>
        ''' iKantT and iKantL are Integer, while every other counter is Short. Under Option Strict,
        ''' putting either one into a Short needs an explicit conversion. That conversion throws
        ''' OverflowException outside -32768 to 32767.
        ''' </summary>
        Private m_iKantT As Integer
        ''' <summary>
        ''' Its range reaches about plus or minus 2.1 billion, and Clone copies it through the
        ''' Integer property. A value such as 100000 therefore survives a copy unchanged, even
        ''' though none of the Short counters could hold it.
        ''' </summary>
        Private m_iKantL As Integer
        ''' <summary>
        ''' m_iRsys and m_iIdxRsys are stored independently, and nothing in this class keeps one in
        ''' step with the other when either is set.
        ''' </summary>
        Private m_iRsys As Short
        Private m_iIdxRsys As Short
        Private m_iGdT As Short
        Private m_iVglTabDicke As Short
        Private m_iTabLS As Short
        Private m_iSegmEnd As Short
        Private m_iFalzW As Short

#End Region

#Region "Eigenschaften"

        ''' <summary>
        ''' Every property here follows one pattern: the getter returns the field and the setter
        ''' stores the value as given.
        ''' </summary>
        Public Property fsys() As Short
            Get
                ' Short is a value type, so the caller receives a copy of the number. After Dim n
                ' As Short = c.fsys : n += 1S, c.fsys is unchanged until n is assigned back
                ' through the setter.
                Return m_fsys
            End Get
            Set(ByVal Value As Short)
                ' Negative values such as -1 are kept as they are. A caller holding an Integer
                ' must write CShort(x) under Option Strict, and for x = 40000 that conversion, not
                ' this setter, throws OverflowException.
                m_fsys = Value
            End Set
        End Property

        Public Property feins() As Short
            Get
                Return m_feins
            End Get
            Set(ByVal Value As Short)
                ' A compound update such as feins += 1S reads through the getter and then writes
                ' through the setter. With Visual Basic's default overflow checking, Short plus
                ' Short stays Short and throws OverflowException when feins is already 32767.
                ' feins += 1 with an Integer literal produces an Integer and does not compile
                ' under Option Strict.
                m_feins = Value
            End Set
        End Property

        Public Property iSerie() As Short
            Get
                Return m_iSerie
            End Get
            Set(ByVal Value As Short)
                m_iSerie = Value
            End Set
        End Property

        Public Property evsys() As Short
            Get
                Return m_evsys
            End Get
            Set(ByVal Value As Short)
                m_evsys = Value
            End Set
        End Property

        Public Property vssys() As Short
            Get
                Return m_vssys
            End Get
            Set(ByVal Value As Short)
                m_vssys = Value
            End Set
        End Property

        Public Property sprvar() As Short
            Get
                Return m_sprvar
            End Get
            Set(ByVal Value As Short)
                m_sprvar = Value
            End Set
        End Property

        Public Property iSerieVar() As Short
            Get
                Return m_iSerieVar
            End Get
            Set(ByVal Value As Short)
                m_iSerieVar = Value
            End Set
        End Property

        Public Property spr456() As Short
            Get
                Return m_spr456
            End Get
            Set(ByVal Value As Short)
                m_spr456 = Value
            End Set
        End Property

        Public Property iSteg() As Short
            Get
                Return m_iSteg
            End Get
            Set(ByVal Value As Short)
                m_iSteg = Value
            End Set
        End Property

        Public Property wisch() As Short
            Get
                Return m_wisch
            End Get
            Set(ByVal Value As Short)
                m_wisch = Value
            End Set
        End Property

        Public Property bldq() As Short
            Get
                Return m_bldq
            End Get
            Set(ByVal Value As Short)
                m_bldq = Value
            End Set
        End Property

        Public Property aufdq() As Short
            Get
                Return m_aufdq
            End Get
            Set(ByVal Value As Short)
                m_aufdq = Value
            End Set
        End Property

        Public Property evq() As Short
            Get
                Return m_evq
            End Get
            Set(ByVal Value As Short)
                m_evq = Value
            End Set
        End Property

        Public Property sprq() As Short
            Get
                Return m_sprq
            End Get
            Set(ByVal Value As Short)
                m_sprq = Value
            End Set
        End Property

        Public Property sprgq() As Short
            Get
                Return m_sprgq
            End Get
            Set(ByVal Value As Short)
                m_sprgq = Value
            End Set
        End Property

        Public Property sprrq() As Short
            Get
                Return m_sprrq
            End Get
            Set(ByVal Value As Short)
                m_sprrq = Value
            End Set
        End Property

        Public Property flgq() As Short
            Get
                Return m_flgq
            End Get
            Set(ByVal Value As Short)
                m_flgq = Value
            End Set
        End Property

        ''' <summary>
        ''' Every counter is publicly writable, so any code holding a reference can change it. Code
        ''' that passes this object on and must keep its own values unchanged can pass Clone()
        ''' instead, so the receiver's writes land on the copy.
        ''' </summary>
        Public Property iNFvar() As Short
            Get
                Return m_iNFvar
            End Get
            Set(ByVal Value As Short)
                m_iNFvar = Value
            End Set
        End Property

        Public Property blda() As Short
            Get
                Return m_blda
            End Get
            Set(ByVal Value As Short)
                m_blda = Value
            End Set
        End Property

        Public Property bldi() As Short
            Get
                Return m_bldi
            End Get
            Set(ByVal Value As Short)
                m_bldi = Value
            End Set
        End Property

        Public Property aufdi() As Short
            Get
                Return m_aufdi
            End Get
            Set(ByVal Value As Short)
                m_aufdi = Value
            End Set
        End Property

        Public Property evp() As Short
            Get
                Return m_evp
            End Get
            Set(ByVal Value As Short)
                m_evp = Value
            End Set
        End Property

        Public Property flga() As Short
            Get
                Return m_flga
            End Get
            Set(ByVal Value As Short)
                m_flga = Value
            End Set
        End Property

        Public Property feinla() As Short
            Get
                Return m_feinla
            End Get
            Set(ByVal Value As Short)
                m_feinla = Value
            End Set
        End Property

        Public Property flgi() As Short
            Get
                Return m_flgi
            End Get
            Set(ByVal Value As Short)
                m_flgi = Value
            End Set
        End Property

        Public Property sprra() As Short
            Get
                Return m_sprra
            End Get
            Set(ByVal Value As Short)
                m_sprra = Value
            End Set
        End Property

        Public Property sprri() As Short
            Get
                Return m_sprri
            End Get
            Set(ByVal Value As Short)
                m_sprri = Value
            End Set
        End Property

        Public Property eckvb() As Short
            Get
                Return m_eckvb
            End Get
            Set(ByVal Value As Short)
                m_eckvb = Value
            End Set
        End Property

        Public Property feckvb() As Short
            Get
                Return m_feckvb
            End Get
            Set(ByVal Value As Short)
                m_feckvb = Value
            End Set
        End Property

        Public Property iHorn() As Short
            Get
                Return m_iHorn
            End Get
            Set(ByVal Value As Short)
                ' This setter, like all the others here, takes no lock. A single Short or Integer
                ' read or write is atomic on .NET. However, a Clone that runs while another thread
                ' calls setters can copy some counters from before those writes and some from
                ' after them.
                m_iHorn = Value
            End Set
        End Property

        Public Property iHornAkt() As Short
            Get
                Return m_iHornAkt
            End Get
            Set(ByVal Value As Short)
                m_iHornAkt = Value
            End Set
        End Property

        Public Property zprof() As Short
            Get
                Return m_zprof
            End Get
            Set(ByVal Value As Short)
                m_zprof = Value
            End Set
        End Property

        Public Property iZusQS() As Short
            Get
                Return m_iZusQS
            End Get
            Set(ByVal Value As Short)
                m_iZusQS = Value
            End Set
        End Property

        Public Property stulp() As Short
            Get
                Return m_stulp
            End Get
            Set(ByVal Value As Short)
                m_stulp = Value
            End Set
        End Property

        Public Property vgltab() As Short
            Get
                Return m_vgltab
            End Get
            Set(ByVal Value As Short)
                m_vgltab = Value
            End Set
        End Property

        Public Property iFarbeAlu() As Short
            Get
                Return m_iFarbeAlu
            End Get
            Set(ByVal Value As Short)
                m_iFarbeAlu = Value
            End Set
        End Property

        Public Property iRS() As Short
            Get
                Return m_iRS
            End Get
            Set(ByVal Value As Short)
                m_iRS = Value
            End Set
        End Property

        Public Property iGH() As Short
            Get
                Return m_iGH
            End Get
            Set(ByVal Value As Short)
                m_iGH = Value
            End Set
        End Property

        Public Property iST() As Short
            Get
                Return m_iST
            End Get
            Set(ByVal Value As Short)
                m_iST = Value
            End Set
        End Property

        Public Property iKantK() As Short
            Get
                Return m_iKantK
            End Get
            Set(ByVal Value As Short)
                m_iKantK = Value
            End Set
        End Property

        Public Property iKantD() As Short
            Get
                Return m_iKantD
            End Get
            Set(ByVal Value As Short)
                m_iKantD = Value
            End Set
        End Property

        ''' <summary>
        ''' Because this property is Integer, c.iKantT = c.iKantK widens a Short implicitly and
        ''' compiles without a cast. The reverse assignment, c.iKantK = c.iKantT, is rejected at
        ''' compile time under Option Strict.
        ''' </summary>
        Public Property iKantT() As Integer
            Get
                Return m_iKantT
            End Get
            Set(ByVal Value As Integer)
                ' Any Integer is stored, including negative values and values above 32767 such as
                ' 50000. This counter and iKantL can therefore hold numbers that no other counter
                ' here can.
                m_iKantT = Value
            End Set
        End Property

        Public Property iKantL() As Integer
            Get
                Return m_iKantL
            End Get
            Set(ByVal Value As Integer)
                ' The setter is symmetric with iKantT, so the two Integer counters behave the same
                ' way, and neither is limited or checked against the other.
                m_iKantL = Value
            End Set
        End Property

        Public Property iRsys() As Short
            Get
                Return m_iRsys
            End Get
            Set(ByVal Value As Short)
                m_iRsys = Value
            End Set
        End Property

        Public Property iIdxRsys() As Short
            Get
                Return m_iIdxRsys
            End Get
            Set(ByVal Value As Short)
                ' The stored index is not compared with iRsys or with any collection, so any
                ' Short, including a negative one, is accepted here.
                m_iIdxRsys = Value
            End Set
        End Property

        Public Property iGdT() As Short
            Get
                Return m_iGdT
            End Get
            Set(ByVal Value As Short)
                m_iGdT = Value
            End Set
        End Property

        Public Property iVglTabDicke() As Short
            Get
                Return m_iVglTabDicke
            End Get
            Set(ByVal Value As Short)
                m_iVglTabDicke = Value
            End Set
        End Property

        Public Property iTabLS() As Short
            Get
                Return m_iTabLS
            End Get
            Set(ByVal Value As Short)
                m_iTabLS = Value
            End Set
        End Property

        Public Property iSegmEnd() As Short
            Get
                Return m_iSegmEnd
            End Get
            Set(ByVal value As Short)
                ' The parameter is spelled value here and Value in the earlier setters. Visual
                ' Basic names are not case-sensitive, so the spelling makes no difference to
                ' callers or to behaviour.
                m_iSegmEnd = value
            End Set
        End Property

        Public Property iFalzW() As Short
            Get
                Return m_iFalzW
            End Get
            Set(ByVal value As Short)
                ' This is the last counter both in declaration order and in Clone's list. Keeping
                ' new counters at this end, with a matching entry appended after .iFalzW in Clone,
                ' keeps the three orders aligned.
                m_iFalzW = value
            End Set
        End Property

#End Region

#Region "ISimpleCloneable(Of THSzaehler) Member"

        ''' <summary>
        ''' The object initializer first runs the default constructor and then sets each listed
        ''' property. Any counter left out of this list stays 0 in the copy, so a new counter must
        ''' be added here as well. The setters have no side effects, so the listed order does not
        ''' matter.
        ''' </summary>
        Public Function Clone() As THSzaehler Implements ISimpleCloneable(Of THSzaehler).Clone
            ' Every field is a Short or Integer value, so the copy holds its own numbers and
            ' shares no state with the source. After copy.fsys = 5, the original's fsys is
            ' unchanged, and the reverse holds as well. The generic interface makes the return
            ' type THSzaehler, so callers need no cast. Because the class is NotInheritable, no
            ' subclass can add fields that this copy would drop. Each value is read through its
            ' getter, which returns the field directly, so the result matches a direct field copy.
            Return New THSzaehler With _
                   { _
                   .fsys = Me.fsys, _
                   .feins = Me.feins, _
                   .iSerie = Me.iSerie, _
                   .evsys = Me.evsys, _
                   .vssys = Me.vssys, _
                   .sprvar = Me.sprvar, _
                   .iSerieVar = Me.iSerieVar, _
                   .spr456 = Me.spr456, _
                   .iSteg = Me.iSteg, _
                   .wisch = Me.wisch, _
                   .bldq = Me.bldq, _
                   .aufdq = Me.aufdq, _
                   .evq = Me.evq, _
                   .sprq = Me.sprq, _
                   .sprgq = Me.sprgq, _
                   .sprrq = Me.sprrq, _
                   .flgq = Me.flgq, _
                   .iNFvar = Me.iNFvar, _
                   .blda = Me.blda, _
                   .bldi = Me.bldi, _
                   .aufdi = Me.aufdi, _
                   .evp = Me.evp, _
                   .flga = Me.flga, _
                   .feinla = Me.feinla, _
                   .flgi = Me.flgi, _
                   .sprra = Me.sprra, _
                   .sprri = Me.sprri, _
                   .eckvb = Me.eckvb, _
                   .feckvb = Me.feckvb, _
                   .iHorn = Me.iHorn, _
                   .iHornAkt = Me.iHornAkt, _
                   .zprof = Me.zprof, _
                   .iZusQS = Me.iZusQS, _
                   .stulp = Me.stulp, _
                   .vgltab = Me.vgltab, _
                   .iFarbeAlu = Me.iFarbeAlu, _
                   .iRS = Me.iRS, _
                   .iGH = Me.iGH, _
                   .iST = Me.iST, _
                   .iKantK = Me.iKantK, _
                   .iKantD = Me.iKantD, _
                   .iKantT = Me.iKantT, _
                   .iKantL = Me.iKantL, _
                   .iRsys = Me.iRsys, _
                   .iIdxRsys = Me.iIdxRsys, _
                   .iGdT = Me.iGdT, _
                   .iVglTabDicke = Me.iVglTabDicke, _
                   .iTabLS = Me.iTabLS, _
                   .iSegmEnd = Me.iSegmEnd, _
                   .iFalzW = Me.iFalzW _
                   }
        End Function

#End Region

    End Class

End Namespace
