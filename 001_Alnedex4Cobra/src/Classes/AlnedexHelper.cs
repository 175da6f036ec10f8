using System;
using System.Collections.Generic;
using System.Linq;
using LorlaTra;
using Cobra.Common;
using Cobra.Common.Database.BusinessObjects.Data;
using DevExpress.Xpo;
using DevExpress.XtraEditors;
using Alnedex4Cobra.Properties;

namespace Alnedex4Cobra.Classes
{
    /// <summary>
    /// Verbindung zum 'News & Mail Service' Server mit den Einstellungen des Plug-ins
    /// </summary>
    public class AlnedexHelper
    {
        /// <summary>
        /// Grund, warum GetAlnedexClient null geliefert hat: "cancel", wenn der Benutzer die
        /// Kontoeinrichtung abgebrochen hat, sonst die Fehlerdetails des Clients.
        /// </summary>
        public string LastError { get; private set; } = "";

        /// <summary>
        /// Liefert einen angemeldeten Client oder null (siehe LastError).
        /// </summary>
        public AlnedexClient GetAlnedexClient()
        {
            AlnedexClient client = new AlnedexClient();
            client.ServerIP = Settings.Default.ServerIP;
            client.ServerPort = Settings.Default.ServerPort;

            //
            // Ohne gespeicherte Anmeldung: Kontoeinrichtung anzeigen
            //
            if (String.IsNullOrEmpty(client.UserName))
            {
                client.EditAccountSettings();
                if (String.IsNullOrEmpty(client.UserName))
                {
                    LastError = "cancel";
                    return null;
                }
            }

            //
            // Anmeldung prüfen
            //
            client.RetrieveAccountStat();
            if (client.HasError())
            {
                LastError = client.GetErrorDetails();
                return null;
            }
            return client;
        }

        /// <summary>
        /// Liefert einen angemeldeten Client oder zeigt, wie DlgMailings, den Verbindungsfehler an
        /// und liefert null.
        /// </summary>
        public static AlnedexClient Connect()
        {
            AlnedexHelper E = new AlnedexHelper();
            AlnedexClient Alnedex = E.GetAlnedexClient();
            if (Alnedex == null)
            {
                if (E.LastError == "")
                    XtraMessageBox.Show("Keine Verbindung zum 'News & Mail Service' Server möglich. Bitte probieren Sie es später noch einmal oder kontaktieren Sie den Support.");
                else if (E.LastError != "cancel")
                    XtraMessageBox.Show(E.LastError);
            }
            return Alnedex;
        }

        /// <summary>
        /// Die IDs aller Adressen in Cobra
        /// </summary>
        public static List<int> GetAddressIDs()
        {
            return new XPCollection<AddressView>(CobraMain.UnitOfWorkProvider.DefaultUnitOfWork).Select(a => a.ID).ToList();
        }

        /// <summary>
        /// Deutsche Beschreibung einer Versandstatus-Nummer des Versandprotokolls
        /// </summary>
        public static string GetResultDescription(string result)
        {
            switch (result)
            {
                case "1": return "Zugestellt";
                case "2": return "Empfänger unbekannt";
                case "3": return "Host unbekannt";
                case "4": return "Weiterleitung abgelehnt";
                case "5": return "Sonstiger Fehler";
                case "6": return "Nicht anschreiben";
                case "7": return "Zeitüberschreitung";
                default: return result;
            }
        }
    }
}
