// Stand-in for InTheHand.Win32, the device registry of the old wrapper, which no registry serves.
// It hands on to Microsoft.Win32.Registry, which Mono keeps in files that every process shares.
namespace InTheHand.Win32
{
    /// <summary>
    /// Hands each registry call to a wrapped Microsoft.Win32.RegistryKey, trimming trailing
    /// backslashes from subkey names, giving null for a missing subkey, and casting value kinds
    /// across by number.
    /// </summary>
    public enum RegistryValueKind
    {
        String = Microsoft.Win32.RegistryValueKind.String,
        Binary = Microsoft.Win32.RegistryValueKind.Binary,
        DWord = Microsoft.Win32.RegistryValueKind.DWord
    }

    public static class Registry
    {
        public static readonly RegistryKey LocalMachine = new RegistryKey(Microsoft.Win32.Registry.LocalMachine);
        public static readonly RegistryKey CurrentUser = new RegistryKey(Microsoft.Win32.Registry.CurrentUser);
    }

    public class RegistryKey
    {
        readonly Microsoft.Win32.RegistryKey key;

        internal RegistryKey(Microsoft.Win32.RegistryKey key) { this.key = key; }

        static RegistryKey Wrap(Microsoft.Win32.RegistryKey key) => key == null ? null : new RegistryKey(key);

        public RegistryKey OpenSubKey(string name) => OpenSubKey(name, false);

        public RegistryKey OpenSubKey(string name, bool writable) => Wrap(key.OpenSubKey(name.TrimEnd('\\'), writable));

        public RegistryKey CreateSubKey(string name) => Wrap(key.CreateSubKey(name.TrimEnd('\\')));

        public object GetValue(string name) => key.GetValue(name);

        public void SetValue(string name, object value) => key.SetValue(name, value);

        public void SetValue(string name, object value, RegistryValueKind kind) =>
            key.SetValue(name, value, (Microsoft.Win32.RegistryValueKind)kind);

        public int SubKeyCount => key.SubKeyCount;

        public void Close() => key.Close();
    }
}
