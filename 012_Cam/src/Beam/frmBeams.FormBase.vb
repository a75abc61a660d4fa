Option Strict Off
Option Explicit On

Imports SEERCommon
Imports SEERModel
Imports PriteRa
Imports SELISTCTRLXLib
Imports System.Math
Imports SEERCommon.TranslationHandler

Namespace Beam
Partial Friend Class frmBeams
	Inherits System.Windows.Forms.Form

End Class
End Namespace
