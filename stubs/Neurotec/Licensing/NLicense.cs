// Stand-in: the licence service. There is no licence here, so no component is ever granted.
namespace Neurotec.Licensing
{
	public static class NLicense
	{
		/// <summary>
		/// Always refuses: returns false for every server, port and component list.
		/// </summary>
		public static bool ObtainComponents(string server, int port, string components)
		{
			return false;
		}

		/// <summary>
		/// Nothing was obtained, so there is nothing to hand back.
		/// </summary>
		public static void ReleaseComponents(string components)
		{
		}
	}
}
