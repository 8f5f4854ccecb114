Imports Telbetra.Construction
Namespace Global.Norvivex
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="benutzerstore", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Partial Public Class benutzerstore
        Inherits EntityObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bestell_guidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bezeichnungField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private datumField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private konfigurationField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_guidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_inside_guidField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_inside_urlField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_urlField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private positions_idField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private session_tokenField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tokenField As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bestell_guid() As String
            Get
                Return Me.bestell_guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bestell_guidField, value) <> true) Then
                    Me.bestell_guidField = value
                    Me.RaisePropertyChanged("bestell_guid")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bezeichnungField, value) <> true) Then
                    Me.bezeichnungField = value
                    Me.RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property datum() As Date
            Get
                Return Me.datumField
            End Get
            Set
                If (Me.datumField.Equals(value) <> true) Then
                    Me.datumField = value
                    Me.RaisePropertyChanged("datum")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property konfiguration() As String
            Get
                Return Me.konfigurationField
            End Get
            Set
                If (Object.ReferenceEquals(Me.konfigurationField, value) <> true) Then
                    Me.konfigurationField = value
                    Me.RaisePropertyChanged("konfiguration")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property picture_guid() As String
            Get
                Return Me.picture_guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.picture_guidField, value) <> true) Then
                    Me.picture_guidField = value
                    Me.RaisePropertyChanged("picture_guid")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property picture_inside_guid() As String
            Get
                Return Me.picture_inside_guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.picture_inside_guidField, value) <> true) Then
                    Me.picture_inside_guidField = value
                    Me.RaisePropertyChanged("picture_inside_guid")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property picture_inside_url() As String
            Get
                Return Me.picture_inside_urlField
            End Get
            Set
                If (Object.ReferenceEquals(Me.picture_inside_urlField, value) <> true) Then
                    Me.picture_inside_urlField = value
                    Me.RaisePropertyChanged("picture_inside_url")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property picture_url() As String
            Get
                Return Me.picture_urlField
            End Get
            Set
                If (Object.ReferenceEquals(Me.picture_urlField, value) <> true) Then
                    Me.picture_urlField = value
                    Me.RaisePropertyChanged("picture_url")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property positions_id() As String
            Get
                Return Me.positions_idField
            End Get
            Set
                If (Object.ReferenceEquals(Me.positions_idField, value) <> true) Then
                    Me.positions_idField = value
                    Me.RaisePropertyChanged("positions_id")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property session_token() As String
            Get
                Return Me.session_tokenField
            End Get
            Set
                If (Object.ReferenceEquals(Me.session_tokenField, value) <> true) Then
                    Me.session_tokenField = value
                    Me.RaisePropertyChanged("session_token")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                If (Object.ReferenceEquals(Me.tokenField, value) <> true) Then
                    Me.tokenField = value
                    Me.RaisePropertyChanged("token")
                End If
            End Set
        End Property
    End Class
    
    <Global.System.SerializableAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="paneel", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Partial Public Class paneel
        Inherits EntityObject
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private breiteField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private radiusField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private modellidField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private mxField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private myField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pointidxField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pointnrField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private typField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private xField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private yField As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property breite() As Integer
            Get
                Return Me.breiteField
            End Get
            Set
                If (Me.breiteField.Equals(value) <> True) Then
                    Me.breiteField = value
                    Me.RaisePropertyChanged("breite")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property radius() As Integer
            Get
                Return Me.radiusField
            End Get
            Set
                If (Me.radiusField.Equals(value) <> True) Then
                    Me.radiusField = value
                    Me.RaisePropertyChanged("radius")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> True) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property modellid() As Long
            Get
                Return Me.modellidField
            End Get
            Set
                If (Me.modellidField.Equals(value) <> True) Then
                    Me.modellidField = value
                    Me.RaisePropertyChanged("modellid")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property mx() As String
            Get
                Return Me.mxField
            End Get
            Set
                If (Object.ReferenceEquals(Me.mxField, value) <> True) Then
                    Me.mxField = value
                    Me.RaisePropertyChanged("mx")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property my() As String
            Get
                Return Me.myField
            End Get
            Set
                If (Object.ReferenceEquals(Me.myField, value) <> True) Then
                    Me.myField = value
                    Me.RaisePropertyChanged("my")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pointidx() As Integer
            Get
                Return Me.pointidxField
            End Get
            Set
                If (Me.pointidxField.Equals(value) <> True) Then
                    Me.pointidxField = value
                    Me.RaisePropertyChanged("pointidx")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pointnr() As Integer
            Get
                Return Me.pointnrField
            End Get
            Set
                If (Me.pointnrField.Equals(value) <> True) Then
                    Me.pointnrField = value
                    Me.RaisePropertyChanged("pointnr")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property typ() As String
            Get
                Return Me.typField
            End Get
            Set
                If (Object.ReferenceEquals(Me.typField, value) <> True) Then
                    Me.typField = value
                    Me.RaisePropertyChanged("typ")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property x() As String
            Get
                Return Me.xField
            End Get
            Set
                If (Object.ReferenceEquals(Me.xField, value) <> True) Then
                    Me.xField = value
                    Me.RaisePropertyChanged("x")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property y() As String
            Get
                Return Me.yField
            End Get
            Set
                If (Object.ReferenceEquals(Me.yField, value) <> True) Then
                    Me.yField = value
                    Me.RaisePropertyChanged("y")
                End If
            End Set
        End Property
    End Class
    
    <Global.System.SerializableAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="sonderglas", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Partial Public Class sonderglas
        Inherits EntityObject
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bezeichnungField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private breiteField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private clipField As Boolean
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private faerbbarField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private guidField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private modellidField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private mxField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private myField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private nameField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private paneelidField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pos_xField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pos_yField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private radiusField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private randField As Boolean
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private randrgbField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private stretch_xField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private stretch_yField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private x1Field As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private x2Field As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private y1Field As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private y2Field As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bezeichnungField, value) <> True) Then
                    Me.bezeichnungField = value
                    Me.RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property breite() As Integer
            Get
                Return Me.breiteField
            End Get
            Set
                If (Me.breiteField.Equals(value) <> True) Then
                    Me.breiteField = value
                    Me.RaisePropertyChanged("breite")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property clip() As Boolean
            Get
                Return Me.clipField
            End Get
            Set
                If (Me.clipField.Equals(value) <> True) Then
                    Me.clipField = value
                    Me.RaisePropertyChanged("clip")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property faerbbar() As Integer
            Get
                Return Me.faerbbarField
            End Get
            Set
                If (Me.faerbbarField.Equals(value) <> True) Then
                    Me.faerbbarField = value
                    Me.RaisePropertyChanged("faerbbar")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property guid() As String
            Get
                Return Me.guidField
            End Get
            Set
                If (Object.ReferenceEquals(Me.guidField, value) <> True) Then
                    Me.guidField = value
                    Me.RaisePropertyChanged("guid")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> True) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property modellid() As Long
            Get
                Return Me.modellidField
            End Get
            Set
                If (Me.modellidField.Equals(value) <> True) Then
                    Me.modellidField = value
                    Me.RaisePropertyChanged("modellid")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property mx() As String
            Get
                Return Me.mxField
            End Get
            Set
                If (Object.ReferenceEquals(Me.mxField, value) <> True) Then
                    Me.mxField = value
                    Me.RaisePropertyChanged("mx")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property my() As String
            Get
                Return Me.myField
            End Get
            Set
                If (Object.ReferenceEquals(Me.myField, value) <> True) Then
                    Me.myField = value
                    Me.RaisePropertyChanged("my")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.nameField, value) <> True) Then
                    Me.nameField = value
                    Me.RaisePropertyChanged("name")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property paneelid() As Long
            Get
                Return Me.paneelidField
            End Get
            Set
                If (Me.paneelidField.Equals(value) <> True) Then
                    Me.paneelidField = value
                    Me.RaisePropertyChanged("paneelid")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pos_x() As String
            Get
                Return Me.pos_xField
            End Get
            Set
                If (Object.ReferenceEquals(Me.pos_xField, value) <> True) Then
                    Me.pos_xField = value
                    Me.RaisePropertyChanged("pos_x")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pos_y() As String
            Get
                Return Me.pos_yField
            End Get
            Set
                If (Object.ReferenceEquals(Me.pos_yField, value) <> True) Then
                    Me.pos_yField = value
                    Me.RaisePropertyChanged("pos_y")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property radius() As String
            Get
                Return Me.radiusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.radiusField, value) <> True) Then
                    Me.radiusField = value
                    Me.RaisePropertyChanged("radius")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property rand() As Boolean
            Get
                Return Me.randField
            End Get
            Set
                If (Me.randField.Equals(value) <> True) Then
                    Me.randField = value
                    Me.RaisePropertyChanged("rand")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property randrgb() As String
            Get
                Return Me.randrgbField
            End Get
            Set
                If (Object.ReferenceEquals(Me.randrgbField, value) <> True) Then
                    Me.randrgbField = value
                    Me.RaisePropertyChanged("randrgb")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property stretch_x() As Integer
            Get
                Return Me.stretch_xField
            End Get
            Set
                If (Me.stretch_xField.Equals(value) <> True) Then
                    Me.stretch_xField = value
                    Me.RaisePropertyChanged("stretch_x")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property stretch_y() As Integer
            Get
                Return Me.stretch_yField
            End Get
            Set
                If (Me.stretch_yField.Equals(value) <> True) Then
                    Me.stretch_yField = value
                    Me.RaisePropertyChanged("stretch_y")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property x1() As String
            Get
                Return Me.x1Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.x1Field, value) <> True) Then
                    Me.x1Field = value
                    Me.RaisePropertyChanged("x1")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property x2() As String
            Get
                Return Me.x2Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.x2Field, value) <> True) Then
                    Me.x2Field = value
                    Me.RaisePropertyChanged("x2")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property y1() As String
            Get
                Return Me.y1Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.y1Field, value) <> True) Then
                    Me.y1Field = value
                    Me.RaisePropertyChanged("y1")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property y2() As String
            Get
                Return Me.y2Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.y2Field, value) <> True) Then
                    Me.y2Field = value
                    Me.RaisePropertyChanged("y2")
                End If
            End Set
        End Property
    End Class
    
    <Global.System.SerializableAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="glasaufbau", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Partial Public Class glasaufbau
        Inherits EntityObject
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private abzug_beidseitigField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private abzug_einseitigField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private abzug_standardField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private glasaussenField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private glasidField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private glasinnenField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private glasmitteField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kzaufsatzField As Boolean
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kzhochwaermedaemmendField As Boolean
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private materialField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private minanzglaeserField As Integer
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private modellidField As Global.System.Nullable(Of Long)
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property abzug_beidseitig() As Integer
            Get
                Return Me.abzug_beidseitigField
            End Get
            Set
                If (Me.abzug_beidseitigField.Equals(value) <> True) Then
                    Me.abzug_beidseitigField = value
                    Me.RaisePropertyChanged("abzug_beidseitig")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property abzug_einseitig() As Integer
            Get
                Return Me.abzug_einseitigField
            End Get
            Set
                If (Me.abzug_einseitigField.Equals(value) <> True) Then
                    Me.abzug_einseitigField = value
                    Me.RaisePropertyChanged("abzug_einseitig")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property abzug_standard() As Integer
            Get
                Return Me.abzug_standardField
            End Get
            Set
                If (Me.abzug_standardField.Equals(value) <> True) Then
                    Me.abzug_standardField = value
                    Me.RaisePropertyChanged("abzug_standard")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property glasaussen() As Long
            Get
                Return Me.glasaussenField
            End Get
            Set
                If (Me.glasaussenField.Equals(value) <> True) Then
                    Me.glasaussenField = value
                    Me.RaisePropertyChanged("glasaussen")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property glasid() As Long
            Get
                Return Me.glasidField
            End Get
            Set
                If (Me.glasidField.Equals(value) <> True) Then
                    Me.glasidField = value
                    Me.RaisePropertyChanged("glasid")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property glasinnen() As Long
            Get
                Return Me.glasinnenField
            End Get
            Set
                If (Me.glasinnenField.Equals(value) <> True) Then
                    Me.glasinnenField = value
                    Me.RaisePropertyChanged("glasinnen")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property glasmitte() As Long
            Get
                Return Me.glasmitteField
            End Get
            Set
                If (Me.glasmitteField.Equals(value) <> True) Then
                    Me.glasmitteField = value
                    Me.RaisePropertyChanged("glasmitte")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> True) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kzaufsatz() As Boolean
            Get
                Return Me.kzaufsatzField
            End Get
            Set
                If (Me.kzaufsatzField.Equals(value) <> True) Then
                    Me.kzaufsatzField = value
                    Me.RaisePropertyChanged("kzaufsatz")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kzhochwaermedaemmend() As Boolean
            Get
                Return Me.kzhochwaermedaemmendField
            End Get
            Set
                If (Me.kzhochwaermedaemmendField.Equals(value) <> True) Then
                    Me.kzhochwaermedaemmendField = value
                    Me.RaisePropertyChanged("kzhochwaermedaemmend")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property material() As Integer
            Get
                Return Me.materialField
            End Get
            Set
                If (Me.materialField.Equals(value) <> True) Then
                    Me.materialField = value
                    Me.RaisePropertyChanged("material")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property minanzglaeser() As Integer
            Get
                Return Me.minanzglaeserField
            End Get
            Set
                If (Me.minanzglaeserField.Equals(value) <> True) Then
                    Me.minanzglaeserField = value
                    Me.RaisePropertyChanged("minanzglaeser")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property modellid() As Global.System.Nullable(Of Long)
            Get
                Return Me.modellidField
            End Get
            Set
                If (Me.modellidField.Equals(value) <> True) Then
                    Me.modellidField = value
                    Me.RaisePropertyChanged("modellid")
                End If
            End Set
        End Property
    End Class
    
    <Global.System.SerializableAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="kundenelemente", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=true)>  _
    Partial Public Class kundenelemente
        Inherits EntityObject
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private aktivField As Boolean
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private as400idField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bezeichnungField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As Long
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private keyField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kunden_idField As Global.System.Nullable(Of Long)
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kundennrField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private preisField As Double
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tokenField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private typeField As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property aktiv() As Boolean
            Get
                Return Me.aktivField
            End Get
            Set
                If (Me.aktivField.Equals(value) <> True) Then
                    Me.aktivField = value
                    Me.RaisePropertyChanged("aktiv")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property as400id() As String
            Get
                Return Me.as400idField
            End Get
            Set
                If (Object.ReferenceEquals(Me.as400idField, value) <> True) Then
                    Me.as400idField = value
                    Me.RaisePropertyChanged("as400id")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bezeichnung() As String
            Get
                Return Me.bezeichnungField
            End Get
            Set
                If (Object.ReferenceEquals(Me.bezeichnungField, value) <> True) Then
                    Me.bezeichnungField = value
                    Me.RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> True) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.keyField, value) <> True) Then
                    Me.keyField = value
                    Me.RaisePropertyChanged("key")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kunden_id() As Global.System.Nullable(Of Long)
            Get
                Return Me.kunden_idField
            End Get
            Set
                If (Me.kunden_idField.Equals(value) <> True) Then
                    Me.kunden_idField = value
                    Me.RaisePropertyChanged("kunden_id")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kundennr() As String
            Get
                Return Me.kundennrField
            End Get
            Set
                If (Object.ReferenceEquals(Me.kundennrField, value) <> True) Then
                    Me.kundennrField = value
                    Me.RaisePropertyChanged("kundennr")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property preis() As Double
            Get
                Return Me.preisField
            End Get
            Set
                If (Me.preisField.Equals(value) <> True) Then
                    Me.preisField = value
                    Me.RaisePropertyChanged("preis")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                If (Object.ReferenceEquals(Me.tokenField, value) <> True) Then
                    Me.tokenField = value
                    Me.RaisePropertyChanged("token")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.typeField, value) <> True) Then
                    Me.typeField = value
                    Me.RaisePropertyChanged("type")
                End If
            End Set
        End Property
    End Class
    
End Namespace
