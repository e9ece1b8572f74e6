/*
 * Supplies the command icons of the menus and toolbars as small WPF controls. Each concrete class
 * only passes one short glyph string to IconBase, whose constructor wraps it in a centred
 * TextBlock and makes that the control's content. Code that places an icon, such as BuzzerModeItem
 * in ConfigurationViewModel.BuzzerModes, just creates a new instance wherever it needs one.
 */
using System.Windows;
using System.Windows.Controls;

namespace PelveTro
{
    // The command icons of the menus and toolbars (CommandItem, BuzzerModeItem take them as content).
    // The program's vector icons are not in the repo: each is a plain glyph in a ContentControl.
    public abstract class IconBase : ContentControl
    {
        /// <summary>
        /// Protected, so only the icon subclasses build one; the glyph text is shown exactly as
        /// given, with no lookup or scaling.
        /// </summary>
        protected IconBase(string glyph)
        {
            // Each instance gets its own new TextBlock, so icons never share a content element,
            // and the alignments keep the glyph in the middle of whatever space the host gives the
            // control.
            Content = new TextBlock { Text = glyph, HorizontalAlignment = HorizontalAlignment.Center, VerticalAlignment = VerticalAlignment.Center };
        }
    }

    public class AboutIcon : IconBase { public AboutIcon() : base("?") { } }
    public class ActiveAlarmsIcon : IconBase { public ActiveAlarmsIcon() : base("\u26A0") { } }
    /// <summary>
    /// AntenaIcon and UpLinkIcon pass the same escape, so the two render identically.
    /// </summary>
    public class AntenaIcon : IconBase { public AntenaIcon() : base("\u2191") { } }
    public class AuthorizeNowIcon : IconBase { public AuthorizeNowIcon() : base("\u2714") { } }
    public class BackupIcon : IconBase { public BackupIcon() : base("\u21E9") { } }
    public class BridgeTableIcon : IconBase { public BridgeTableIcon() : base("\u2261") { } }
    /// <summary>
    /// The four buzzer icons back the buzzer-mode menu; the advanced-auto one appears there only
    /// for devices with Link32 support.
    /// </summary>
    public class BuzzerIconAdvancedAuto : IconBase { public BuzzerIconAdvancedAuto() : base("A+") { } }
    public class BuzzerIconAuto : IconBase { public BuzzerIconAuto() : base("A") { } }
    public class BuzzerOffIcon : IconBase { public BuzzerOffIcon() : base("\u266A") { } }
    public class BuzzerOnIcon : IconBase { public BuzzerOnIcon() : base("\u266B") { } }
    public class ChangeBandIcon : IconBase { public ChangeBandIcon() : base("\u2248") { } }
    public class CheckUpdatesIcon : IconBase { public CheckUpdatesIcon() : base("\u21BB") { } }
    public class ConfigureIcon : IconBase { public ConfigureIcon() : base("\u2699") { } }
    public class DeactivateIcon : IconBase { public DeactivateIcon() : base("\u23FB") { } }
    public class DeregisterIcon : IconBase { public DeregisterIcon() : base("\u2716") { } }
    public class DownLinkIcon : IconBase { public DownLinkIcon() : base("\u2193") { } }
    public class EstThroughputIcon : IconBase { public EstThroughputIcon() : base("\u21C5") { } }
    public class LinkBudgetCalcIcon : IconBase { public LinkBudgetCalcIcon() : base("\u2211") { } }
    public class PerformancoMonitorIcon : IconBase { public PerformancoMonitorIcon() : base("\u2197") { } }
    public class RecentEventsIcon : IconBase { public RecentEventsIcon() : base("\u2630") { } }
    public class RegisterIcon : IconBase { public RegisterIcon() : base("+") { } }
    public class ReplaceIcon : IconBase { public ReplaceIcon() : base("\u21C4") { } }
    public class ResetIcon : IconBase { public ResetIcon() : base("\u21BA") { } }
    public class RestrictionTableIcon : IconBase { public RestrictionTableIcon() : base("\u2298") { } }
    public class ServicesCategories : IconBase { public ServicesCategories() : base("\u2637") { } }
    public class SpectrumViewIcon : IconBase { public SpectrumViewIcon() : base("\u223F") { } }
    public class SuspendIcon : IconBase { public SuspendIcon() : base("\u23F8") { } }
    public class UpLinkIcon : IconBase { public UpLinkIcon() : base("\u2191") { } }
    public class UpdateServiceIcon : IconBase { public UpdateServiceIcon() : base("\u21E7") { } }
}
