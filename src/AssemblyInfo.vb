Imports System.Reflection
Imports System.Runtime.InteropServices

' General Information about an assembly is controlled through the following 
' set of attributes. Change these attribute values to modify the information
' associated with an assembly.

' Review the values of the assembly attributes

<Assembly: AssemblyTitle("NeighborhoodDatabase")> 
<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCompany("SysaVo, Inc.")> 
<Assembly: AssemblyProduct("NeighborhoodDatabase")>
<Assembly: AssemblyCopyright("Copyright © 2006")> 
<Assembly: AssemblyTrademark("")> 

<Assembly: ComVisible(False)>

'The following GUID is for the ID of the typelib if this project is exposed to COM
<Assembly: Guid("7de8bd80-d7be-4c49-830c-5507266492bd")> 

' Version information for an assembly consists of the following four values:
'
'      Major Version
'      Minor Version 
'      Build Number
'      Revision
'
' You can specify all the values or you can default the Build and Revision Numbers 
' by using the '*' as shown below:

<Assembly: AssemblyVersion("12.0.1.0")> 
