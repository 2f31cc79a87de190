' Lets the VB test project reach the forms' controls (Friend WithEvents), as the tests fill and click them.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("BzCommon.Tests")>
