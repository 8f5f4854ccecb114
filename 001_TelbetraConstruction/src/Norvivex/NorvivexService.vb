' Declares two enums exchanged with a WCF data service. Each member carries EnumMember without a
' Value, so it travels by its name (rund, pz, links, rechts) within the contract namespace shown,
' and renaming a member changes the wire format.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Bohrtyp", Namespace:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>  _
    Public Enum Bohrtyp As Integer
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        rund = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        pz = 1
    End Enum
    
    ''' <summary>
    ''' rechts is 0 and links is 1. Solrelio.Din is a separate type, so map between the two rather
    ''' than casting.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Din", Namespace:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>  _
    Public Enum Din As Integer
        
        ''' <summary>
        ''' Declaration order does not set the numbers: links stays 1 even though it is listed
        ''' first.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        links = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        rechts = 0
    End Enum
    
End Namespace
