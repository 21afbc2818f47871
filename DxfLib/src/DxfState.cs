namespace DxfLib
{
    /// <summary>
    /// The coordinate conversion asked for by the running import or export: whether to convert,
    /// the source and target EPSG codes, and the converter taken from the main form.
    /// </summary>
    internal static class DxfState
    {
        public static bool ConvertMap;
        public static int SourceEpsg;
        public static int TargetEpsg;
        public static object Converter;
    }

    /// <summary>
    /// The type of DxfMain's currentHatch. It is declared here, not in ObjLib, because an ObjLib.Hatch
    /// would take the place of ACadSharp's Hatch that cadHatch.vb names unqualified.
    /// </summary>
    internal class Hatch
    {
    }
}

