' Defines a class whose single public method returns without performing any action.
Option Strict On
Option Explicit On 

Imports Microsoft.Win32

Public Class ControlSet

  Public Sub CheckMILEDEXVersion()
  End Sub


End Class
