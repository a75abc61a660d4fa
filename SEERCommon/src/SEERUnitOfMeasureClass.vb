''' <summary>
''' The display precision of the host's active document, passed by the calculators to the
''' document's UnitsOfMeasure.FormatUnit: the decimals of lengths, angles and torques, read from
''' the document's units by GetActiveDocumentUOM (2 until then, and when no host or document is
''' there).
''' </summary>
Public Class SEERUnitOfMeasureClass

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
        Dim lApplication As SolidEdge.Framework.Interop.Application
        Dim lDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            lApplication = GetObject(, "SolidEdge.Application")
            lDocument = lApplication.ActiveDocument
            If lDocument Is Nothing Then Return
            For Each lUnit As SolidEdge.Framework.Interop.UnitOfMeasure In lDocument.UnitsOfMeasure
                Select Case lUnit.Type
                    Case SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance : mLengthPrecision = CShort(lUnit.Precision)
                    Case SolidEdge.Framework.Interop.UnitTypeConstants.igUnitAngle : mAnglePrecision = CShort(lUnit.Precision)
                    Case SolidEdge.Framework.Interop.UnitTypeConstants.igUnitTorque : mTorquePrecision = CShort(lUnit.Precision)
                End Select
            Next
        Catch ex As Exception
            ' No host or no document: the precisions stay as they are.
        End Try
    End Sub

End Class
