using System.Drawing;
using System.Globalization;
using System.Resources;
using System.Runtime.CompilerServices;
using WhitelistCloud;

internal class ImageResources
{
    internal ImageResources()
    {
    }

    internal static System.Resources.ResourceManager GetResourceManager()
    {
        if (ReferenceEquals(ImageResources.resourceManager, null))
        {
            ImageResources.resourceManager = new global::System.Resources.ResourceManager(StringTable.GetString("", 7), typeof(ImageResources).Assembly);
        }
        return ImageResources.resourceManager;
    }

    internal static global::System.Globalization.CultureInfo GetCulture()
    {
        return ImageResources.resourceCulture;
    }

    internal static void SetCulture(global::System.Globalization.CultureInfo value)
    {
        ImageResources.resourceCulture = value;
    }

    internal static global::System.Drawing.Bitmap GetPanelBackground1()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 0), ImageResources.resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }

    internal static global::System.Drawing.Bitmap GetPanelBackground2()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 8), ImageResources.resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }

    internal static global::System.Drawing.Bitmap GetPanelBackground3()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 4), ImageResources.resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }

    internal static global::System.Drawing.Bitmap GetPanelBackground4()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 2), ImageResources.resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }

    internal static global::System.Drawing.Bitmap GetSmallButton()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 6), ImageResources.resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }

    internal static global::System.Drawing.Bitmap GetUpdateStatus()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 2), ImageResources.resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }

    internal static global::System.Drawing.Icon GetIconKey6()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 6), ImageResources.resourceCulture);
        return ((global::System.Drawing.Icon)(obj));
    }

    internal static global::System.Drawing.Icon GetIconKey4()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 4), ImageResources.resourceCulture);
        return ((global::System.Drawing.Icon)(obj));
    }

    internal static global::System.Drawing.Bitmap GetLogo()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 4), ImageResources.resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }

    internal static global::System.Drawing.Bitmap GetSearching()
    {
        object obj = ImageResources.GetResourceManager().GetObject(StringTable.GetString("", 8), ImageResources.resourceCulture);
        return ((global::System.Drawing.Bitmap)(obj));
    }

    private static global::System.Resources.ResourceManager resourceManager;

    private static global::System.Globalization.CultureInfo resourceCulture;
}
