// Stand-in for the Registry library of the device: handed on to Microsoft.Win32.Registry, which
// Mono keeps in a per-user store.
using Microsoft.Win32;

namespace Registry
{
	public class Registry
	{
		private RegistryKey root = Microsoft.Win32.Registry.CurrentUser;

		/// <summary>
		/// 0x80000001 is the current user, 0x80000002 the machine.
		/// </summary>
		public void RootKey(uint key)
		{
			root = key == 0x80000002 ? Microsoft.Win32.Registry.LocalMachine : Microsoft.Win32.Registry.CurrentUser;
		}

		/// <summary>
		/// The value, or null where the key or the value is absent.
		/// </summary>
		public object GetValue(string subKey, string name)
		{
			using (RegistryKey key = root.OpenSubKey(subKey))
			{
				return key == null ? null : key.GetValue(name);
			}
		}

		public void SetStringValue(string subKey, string name, string value)
		{
			using (RegistryKey key = root.CreateSubKey(subKey))
			{
				key.SetValue(name, value);
			}
		}

		public void CreateSubKey(string parent, string subKey)
		{
			root.CreateSubKey(parent == "" ? subKey : parent + "\\" + subKey).Close();
		}
	}
}
