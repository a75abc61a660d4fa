' Defines the V-belt design options as enumerations with explicit integer values and stores one
' choice from each. Each field starts at its enum's zero member until an owner such as SEERVBelt
' sets it. The setters store any value, including integers that match no defined member.
Namespace VBelt
Friend Class SEERVBeltGuide

	Enum VBeltDesignCriteria
		BasedOnCenterDistance = 0
		BasedOnBeltPitchLength = 1
	End Enum

	Enum VBeltDesignMethod
		BasedOnPulleyDiameters = 0
		BasedOnTransmissionRatio = 1
	End Enum

	Enum VBeltLoadCalculation
		CalculatePower = 0
		CalculateTorque = 1
		CalculateSpeed = 2
	End Enum


	Enum VBeltAssemblyRelation
		No = 0
		Yes = 1
		Locked = 2
	End Enum

	' Private variables defining the guide settings.
	Private mDesignCriteria As VBeltDesignCriteria
	''' <summary>
	''' Starts at BasedOnPulleyDiameters, but SEERVBelt's constructor changes it to
	''' BasedOnTransmissionRatio.
	''' </summary>
	Private mDesignMethod As VBeltDesignMethod
	Private mLoadCalculation As VBeltLoadCalculation
	Private mAssemblyRelation As VBeltAssemblyRelation


	' // Define Properties.

	Public Property AssemblyRelation() As VBeltAssemblyRelation
		Get
			AssemblyRelation = mAssemblyRelation
		End Get
		Set(ByVal Value As VBeltAssemblyRelation)
			' Nothing checks that Value is a defined member, so an integer cast to the enum, such
			' as 3, is stored unchanged.
			mAssemblyRelation = Value
		End Set
	End Property

	Public Property DesignCriteria() As VBeltDesignCriteria
		Get
			DesignCriteria = mDesignCriteria
		End Get
		Set(ByVal Value As VBeltDesignCriteria)
			mDesignCriteria = Value
		End Set
	End Property

	Public Property DesignMethod() As VBeltDesignMethod
		Get
			DesignMethod = mDesignMethod
		End Get
		Set(ByVal Value As VBeltDesignMethod)
			mDesignMethod = Value
		End Set
	End Property

	Public Property LoadCalculation() As VBeltLoadCalculation
		Get
			LoadCalculation = mLoadCalculation
		End Get
		Set(ByVal Value As VBeltLoadCalculation)
			mLoadCalculation = Value
		End Set
	End Property

End Class
End Namespace
