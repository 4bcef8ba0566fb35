/*
 * Learning profile modes, numbered implicitly 0, 1 and 2 in declared order.
 */
using System;
using Neurotec;

namespace Neurotec.SentiSight
{
	[Serializable]
	public enum SELrnMode
	{
		LowProfile,
		HighProfile,
		HighProfileEx,
	}
}
