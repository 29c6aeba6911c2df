// Stand-in for the device's System.Hardware library. The backlight and the Today screen belong to
// the pocket device, which this machine is not: those calls do nothing here.
namespace System
{
	public class Hardware
	{
		public string NetVersion
		{
			get { return Environment.Version.ToString(); }
		}

		public void GCCollect()
		{
			GC.Collect();
		}

		public void BackLightOn()
		{
		}

		public void BackLightNormal()
		{
		}

		public void ShowTodayScreen()
		{
		}
	}
}
