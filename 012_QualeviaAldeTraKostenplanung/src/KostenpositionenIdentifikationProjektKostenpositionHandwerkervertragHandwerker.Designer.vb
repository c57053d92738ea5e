Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

'''<remarks>A craftsman of a contract in the AMADEUS cost positions; the import reads none of his data.</remarks>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class KostenpositionenIdentifikationProjektKostenpositionHandwerkervertragHandwerker
End Class
