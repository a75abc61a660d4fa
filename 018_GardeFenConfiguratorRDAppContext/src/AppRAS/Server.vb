Option Strict On
Option Explicit On

Namespace AppRAS

  ''' <summary>
  ''' Const values are copied into every assembly at build time. Changing the port or names needs
  ''' every user rebuilt to stay in step.
  ''' </summary>
  Public Class Server

    '----------------------------------------------
    'variabili del server x eseguire un processo remoto
    'UDP_PORT:Porta utllizzata per lo scambio di dati
    Public Const RAS_UDP_PORT As Integer = 6913
    'PROC_MSG: prefisso processo
    Public Const RAS_PROCMSG As String = "RD_RAS_PROCMSG"
    'PROC_NAME: nome processo server
    Public Const RAS_PROCESS_NAME As String = "RDApplicationPlayer"
    'SERV_NAME: nome servzio server
    Public Const RAS_SERVICE_NAME As String = "RDRasService"

    '----------------------------------------------

  End Class

End Namespace
