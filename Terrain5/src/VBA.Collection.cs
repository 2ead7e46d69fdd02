// Stand-in declaration of the VBA interop type Collection (no VBA runtime or COM here): the type alone, as the Terrain5 members name it.
namespace VBA;

/// <summary>
/// The VBA collection that the Terrain5 members take and return (constraints, levels, lines).
/// No member of it is called in these declarations.
/// </summary>
public interface Collection
{
}
