// Stand-in for LessBundle of System.Web.Optimization.Less, which no registry serves: a style bundle whose
// .less files are compiled to CSS by the dotless stand-in (stubs/Less) with the plugins that Web.config's
// dotless section registers; other files (scripts too) pass through. Only what 010's page base calls: the constructor.
namespace System.Web.Optimization
{
    using dotless.Core;
    using dotless.Core.configuration;

    public class LessBundle : Bundle
    {
        public LessBundle(string virtualPath) : base(virtualPath, new LessTransform())
        {
        }

        private sealed class LessTransform : IBundleTransform
        {
            public void Process(BundleContext context, BundleResponse response)
            {
                var config = DotlessConfiguration.GetDefault();
                var css = new System.Text.StringBuilder();
                bool script = false;
                foreach (var file in response.Files)
                {
                    string text;
                    using (var reader = new System.IO.StreamReader(file.VirtualFile.Open()))
                        text = reader.ReadToEnd();
                    bool isLess = file.VirtualFile.Name.EndsWith(".less", StringComparison.OrdinalIgnoreCase);
                    script |= file.VirtualFile.Name.EndsWith(".js", StringComparison.OrdinalIgnoreCase);
                    css.AppendLine(isLess ? Less.Parse(text, config) : text);
                }
                response.Content = css.ToString();
                response.ContentType = script ? "text/javascript" : "text/css";
            }
        }
    }
}
