using System;
using System.Windows.Forms;

namespace Alnedex4Cobra.Wnd
{
    public partial class DlgSelectStichwort : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Public propertie, containing the stichwort entery
        /// </summary>
        public string Stichwort { get; private set; }

        /// <summary>
        /// Konstruktor
        /// </summary>        
        public DlgSelectStichwort(string aStichwort)
        {
            InitializeComponent();

            EStichwort.Text = aStichwort;
        }

        /// <summary>
        /// Übernahme des eingegebenen Textes und das Fenster wird mit IDOK geschlossen
        /// </summary>
        private void Bok_Click(object sender, EventArgs e)
        {
            // Stichwort stays null unless OK is pressed; Cancel leaves it unset.
            Stichwort = EStichwort.Text;
            DialogResult = DialogResult.OK;
            Close();
        }

        private void DlgSelectStichwort_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Übernahme der markierten Wert in das Stichwortfeld an der aktuellen Position
        /// </summary>
        private void BAddField_Click(object sender, EventArgs e)
        {
            //
            // Auswahl kopieren
            //
            string T = Convert.ToString(LBFields.SelectedItem);
            // With no selection SelectedItem is null, which Convert.ToString turns into an empty
            // string, so nothing is inserted. For example, text "ab" with the caret at 1 and field
            // JobID gives "a<JobID>b".
            if (string.IsNullOrEmpty( T )==false)
            {
                //
                // Aktuelle Position holen
                //
                int iPos = EStichwort.SelectionStart;
                //
                // Text einfügen
                //
                EStichwort.Text = EStichwort.Text.Insert(iPos, "<" + T + ">");
            }
        }

       

        private void LBFields_SelectedIndexChanged(object sender, EventArgs e)
        {
            
        }

        private void BCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }

    }
}
