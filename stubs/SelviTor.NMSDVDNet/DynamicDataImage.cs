// Stand-in for the burning SDK: dynamic data images (placeholder, filled in by the data work).
namespace SelviTor.NMSDVDNet
{
    public interface IDynamicDataImage { }
    internal sealed class DynamicDataImage : IDynamicDataImage { }
}
