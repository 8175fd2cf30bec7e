/*
 * Declares a configuration page as a WinForms tab with a page number.
 */
using System.Windows.Forms;

namespace LorlaVel.POSConnector.Core.Configuration
{
    public interface IConfigPage
    {
        TabPage Page { get; }
        int PageNumber { get; }
    }
}
