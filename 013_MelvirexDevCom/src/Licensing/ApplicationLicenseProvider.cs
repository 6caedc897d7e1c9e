namespace Melvirex.DevCom.Licensing
{
    /// <summary>
    /// Licence gate of the tag controller. This build holds no licence key, so no licence is
    /// active.
    /// </summary>
    public static class ApplicationLicenseProvider
    {
        public static bool IsLicenseActive() => false;
    }
}
