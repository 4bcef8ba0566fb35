/*
 * Status codes start at Ok = 1, so no member has the value zero.
 */
using System;
using Neurotec;

namespace Neurotec.SentiSight
{
	[Serializable]
	public enum SEStatus
	{
		Ok = 1,
		MaskIsEmpty = 2,
		ShapeNotValid = 3,
		NothingToLearn = 4,
		ModelIsEmpty = 5,
		ModelIsNotGeneralized = 6,
	}
}
