// Stand-in for the burning SDK: data images (placeholder, filled in by the data work).
namespace SelviTor.NMSDVDNet
{
    public interface IDataImage { }
    internal sealed class DataImage : IDataImage { }
}
