using System;

namespace PelveTro.Converters
{
    /// <summary>
    /// Builds the URI of a resource file under a base (pack) path; a relative base is taken as a
    /// component of the assembly that holds T.
    /// </summary>
    public static class UriGenerator
    {
        public static Uri GetResourceUri<T>(string basePath, string fileName)
        {
            var path = basePath.Replace('\\', '/').TrimEnd('/') + "/" + fileName;
            if (!path.Contains(":"))
            {
                path = "pack://application:,,,/" + typeof(T).Assembly.GetName().Name + ";component/" + path.TrimStart('/');
            }
            return new Uri(path, UriKind.RelativeOrAbsolute);
        }
    }
}
