namespace BrireNor.Backup.Views
{
    public partial class BulkBackupMainWindowView
    {
        public BulkBackupMainWindowView()
        {
            InitializeComponent();
        }
    }
}
