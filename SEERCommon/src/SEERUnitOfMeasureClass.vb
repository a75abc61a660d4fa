''' <summary>
''' The display precision of the host's active document, passed by the calculators to the
''' document's UnitsOfMeasure.FormatUnit: the decimals of lengths, angles and torques, read from
''' the document's units by GetActiveDocumentUOM (2 until then, and when no host or document is
''' there).
''' </summary>
Public Class SEERUnitOfMeasureClass

    ' Unit kinds of the host's UnitsOfMeasure (UnitTypeConstants).
    Private Const UnitDistance As Integer = 1
    Private Const UnitAngle As Integer = 2
    Private Const UnitTorque As Integer = 6

    Private mPassword As String
    Private mLengthPrecision As Short = 2
    Private mAnglePrecision As Short = 2
    Private mTorquePrecision As Short = 2

    ' The callers pass the password; it is kept as given.
    Public Sub New(ByVal Password As String)
        mPassword = Password
    End Sub

    Public ReadOnly Property LengthPrecision() As Short
        Get
            Return mLengthPrecision
        End Get
    End Property

    Public ReadOnly Property AnglePrecision() As Short
        Get
            Return mAnglePrecision
        End Get
    End Property

    Public ReadOnly Property TorquePrecision() As Short
        Get
            Return mTorquePrecision
        End Get
    End Property

    '***************************************************************************
    ' Reads the precisions from the units of the host's active document.
    '***************************************************************************
    Public Sub GetActiveDocumentUOM()
        Dim lApplication As Object
        Dim lDocument As Object
        Try
            lApplication = GetObject(, "SolidEdge.Application")
            lDocument = lApplication.ActiveDocument
            If lDocument Is Nothing Then Return
            For Each lUnit As Object In lDocument.UnitsOfMeasure
                Select Case CInt(lUnit.Type)
                    Case UnitDistance : mLengthPrecision = CShort(lUnit.Precision)
                    Case UnitAngle : mAnglePrecision = CShort(lUnit.Precision)
                    Case UnitTorque : mTorquePrecision = CShort(lUnit.Precision)
                End Select
            Next
        Catch ex As Exception
            ' No host or no document: the precisions stay as they are.
        End Try
    End Sub

End Class
