// Stands in for System.Security's X509Certificate2UI (the Windows certificate picker; Mono throws
// NotImplementedException): SelectFromCollection lists the certificates in a plain dialog for the
// user to pick. Compiled into Welralix.Sped, where it takes the framework type's place (CS0436).
using System.Windows.Forms;

namespace System.Security.Cryptography.X509Certificates
{
    public static class X509Certificate2UI
    {
        public static X509Certificate2Collection SelectFromCollection(X509Certificate2Collection certificates, string title, string message, X509SelectionFlag selectionFlag, IntPtr hwndParent)
        {
            var lista = new ListBox { Dock = DockStyle.Fill, SelectionMode = selectionFlag == X509SelectionFlag.MultiSelection ? SelectionMode.MultiExtended : SelectionMode.One };
            foreach (X509Certificate2 c in certificates)
                lista.Items.Add($"{c.GetNameInfo(X509NameType.SimpleName, false)}  |  {c.GetNameInfo(X509NameType.SimpleName, true)}  |  {c.NotAfter:d}");
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            var selecionados = new X509Certificate2Collection();
            using (var f = new Form { Text = title, Width = 640, Height = 320, AcceptButton = ok, StartPosition = FormStartPosition.CenterParent })
            {
                f.Controls.AddRange(new Control[] { lista, new Label { Text = message, Dock = DockStyle.Top, Height = 40 }, ok });
                if (f.ShowDialog(Control.FromHandle(hwndParent)) == DialogResult.OK)
                    foreach (int i in lista.SelectedIndices) selecionados.Add(certificates[i]);
            }
            return selecionados;
        }
    }
}
