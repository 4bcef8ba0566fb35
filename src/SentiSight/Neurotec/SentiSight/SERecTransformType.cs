/*
 * Recognition transform kinds: Auto is 0, followed by 1, 2 and 3 in order.
 */
using System;
using Neurotec;

namespace Neurotec.SentiSight
{
	[Serializable]
	public enum SERecTransformType
	{
		Auto,
		Pespective,
		Affine,
		Similarity,
	}
}
