/*
 * Recognition speed values: Low is zero and High is 0x100.
 */
using System;
using Neurotec;

namespace Neurotec.SentiSight
{
	[Serializable]
	public enum SERecSpeed
	{
		Low = 0x000,
		High = 0x100,
	}
}
