namespace Janus.Windows.GridEX.UITestExtension
{
    /// <summary>Support levels a technology manager reports for a window.</summary>
    internal enum ControlSupportLevel
    {
        NoSupport = 0,
        DefaultSupport = 1
    }
}
