Imports System.Reflection

' The assembly's description, which AppStartup writes to the autoload registration as DESCRIPTION and reads back to tell a registered plug-in.
<Assembly: AssemblyDescription("AlreMex C3DTools for Civil3D")>
