Imports System.Reflection
Imports System.Runtime.InteropServices

' Allgemeine Informationen über eine Assembly werden über die folgenden
' Attribute gesteuert. Hier sollte der Wert eines Assemblyattributs
' festgelegt werden, um die mit der Assembly verknüpften Informationen
' zu ändern.

' Assemblyname
<Assembly: AssemblyTitle("Basics")> 
<Assembly: AssemblyDescription("Grunbasics für alle proj")> 
<Assembly: AssemblyCompany("")> 
<Assembly: AssemblyProduct("bp")> 
<Assembly: AssemblyCopyright("Copyright @ 2024")> 
<Assembly: AssemblyTrademark("")> 

'Die folgende GUID bestimmt die ID der Typbibliothek, wenn dieses Projekt für COM freigegeben wird
<Assembly: Guid("69815AEA-2BD3-4326-B888-BB2030DE54E6")> 

' Versionsinformationen für eine Assembly bestehen aus den folgenden vier Werten:
'
'      Hauptversion
'      Nebenversion 
'      Buildnummer
'      Revision
'
<Assembly: AssemblyVersion("2024.4.8.1")> 
<Assembly: AssemblyFileVersion("2024.4.8.1")> 
