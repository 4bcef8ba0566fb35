/*
 * Feature kinds; Combined's value 3 equals Blob (1) ORed with Shape (2).
 */
using Neurotec;

namespace Neurotec.SentiSight
{
	public enum SEFeatureType
	{
		Blob = 1,
		Shape = 2,
		Combined = 0x03,
	}
}
