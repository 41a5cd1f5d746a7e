using System.CodeDom.Compiler;
using System.Configuration;
using System.ServiceModel;

internal sealed class AppSettings : global::System.Configuration.ApplicationSettingsBase
{
    public static AppSettings GetInstance()
    {
        return AppSettings.defaultInstance;
    }

    private static AppSettings defaultInstance = ((AppSettings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new AppSettings())));
}
