' Global fields shared across the program, among them the network error form.
Option Explicit On

Module modMain

  Public cINI As New clsIni
  Public cFrmConnections As frmConnections
  Public cFrmBTErr As frmBTErr
  Public cLORLEVONav As Object
  Public fNetworkError As frmNetworkError

End Module
