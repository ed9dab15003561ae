namespace ObriviaPDA_Processes
{
    /// <summary>
    /// Location helpers of the PDA processes, imported by Picking.cs with <c>using static</c>. Picking calls none of
    /// its members yet, so it holds none.
    /// </summary>
    public static class Ubicacion
    {
    }
}
