/*
 * Decodes a fixed-layout byte block of installation settings into nested structs and keeps a copy
 * of the raw bytes. The constructor allocates every array at the sizes that Deserialize later
 * fills in place, so the two must agree. Deserialize moves one running offset through the buffer
 * in a fixed order of sections: text labels read by ConvertToString, codes packed two digits per
 * byte, flag bytes split into bit fields, and plain bytes. Serialize hands back the last accepted
 * buffer and does not rebuild bytes from the structs. statusReceived turns true once a whole
 * buffer has been parsed.
 */
using System;
using System.Text;

namespace EvnoVia
{
    /// <summary>
    /// Holds one decoded settings block in m_ParametriImpianto and the bytes it came from in
    /// bufferParametriImpianto. Both change only through Deserialize, or through the
    /// cParametri_Impianto setter for the structs.
    /// </summary>
    public class ParametriImpianto
    {
        // ***************************************************************************
        // *                          STRUTTURA IMPIANTO
        // ***************************************************************************

        // controllo max valore di zone nell'impianto
        public const byte NUMERO_MAX_ZONE = 64;

        // controllo max valore di aree nell'impianto
        public const byte NUMERO_MAX_AREE = 8;

        // controllo max coamndi di uscita
        public const byte NUMERO_MAX_COMANDI = 10;

        // controllo max valore codici nell'impianto
        public const byte NUMERO_MAX_CODICI = 32;

        // controllo max valore di chiavi nell'impianto
        public const byte NUMERO_MAX_CHIAVI = 24;

        // controllo max valore di uscite nell'impianto
        public const byte NUMERO_MAX_USCITE = 38;

        // controllo massimo numero di Macro presenti
        public const byte NUMERO_MAX_MACRO = 10;

        // controllo max comandi acessori in centrale abilitati
        public const byte NUMERO_MAX_COMANDI_RF = 64;

        /// <summary>
        /// Sizes the ProgOrario array in the constructor, while Deserialize loops over a literal 8,
        /// so the two values must match.
        /// </summary>
        public const byte NUMERO_MAX_PROG = 8;

        public const byte NUMERO_MAX_CAMS = 8;
        /// <summary>
        /// Each of the four fixed codes has six digits, one per element, and each digit is a nibble
        /// value from 0 to 15.
        /// </summary>
        public struct CODICE_PRIMARIO
        {
            public byte[] Codice;
        }

        /// <summary>
        /// Four raw bytes copied unchanged from the buffer for each RF command code.
        /// </summary>
        public struct CODICE_RF
        {
            public byte[] GetByte;
        }

        /// <summary>
        /// One user code: six nibble digits, a level taken from the low two bits of its flag byte,
        /// five flag bits and a raw area byte.
        /// </summary>
        public struct CODICE_UTENTE
        {
            public byte[] Codice;
            public byte Livello;
            public bool InsForzato;
            public bool Temp;
            public bool DoppioDis;
            public bool InsRapido;
            public bool Esclusione;
            public byte Aree;
        }

        /// <summary>
        /// One two-byte macro step; in the buffer Param2 comes before Param1.
        /// </summary>
        public struct ISTRUZIONE_MACRO
        {
            public byte Param2;
            public byte Param1;
        }

        /// <summary>
        /// TipoMacro and the two flags come from a single byte, followed by an icon byte, a 16-byte
        /// description and 16 two-byte steps, 50 bytes in all.
        /// </summary>
        public struct MACRO_FUNZIONE
        {
            public byte TipoMacro;
            public bool CodiceRichiesto;
            public bool Abilitato;
            public byte Icona;
            public string Descrizione;
            public ISTRUZIONE_MACRO[] Istruzione;
        }

        /// <summary>
        /// Six bytes in the buffer: hour, minutes, activity and three parameter bytes.
        /// </summary>
        public struct ORARIO_PROGRAMMA
        {
            public byte Ora;
            public byte Minuti;
            public byte Attivita;
            public byte[] Parametri;
        }

        public struct PARAMETRI_IMPIANTO
        {
            // zone
            public string[] Label_Zona;

            // Area
            public string[] Label_Area;

            // Comandi
            public string[] Label_Comando;

            // codice tecnico
            public CODICE_PRIMARIO CodiceTecnico;

            // codice master
            public CODICE_PRIMARIO CodiceMaster;

            // codice remoto
            public CODICE_PRIMARIO CodiceRemoto;

            // codice test
            public CODICE_PRIMARIO CodiceTest;

            // array codici impianto
            public CODICE_UTENTE[] CodiceUtente;

            // uscite
            public USCITA[] Uscita;

            // uscite IOX
            public USCITA[] UscitaEx;

            // struttura zone
            public ZONA[] Zona;

            // dati di configurazione generali
            public PARAM_GENERALI ParametriGenerali;

            // Label dei Comandi Rf in centrale
            public string[] Label_ComandoRf;

            // Label dei Telecomandi in centrale
            public string[] Label_Telecomando;

            // tipi dei Telecomandi in centrale
            public byte[] TipoComando;

            // tipi dei Comandi Rf in centrale
            public byte[] TipoComandoRf;

            // parametri dei Comandi Rf in centrale
            public byte[] ParametriComandoRf;

            // codici dei Comandi Rf in centrale
            public CODICE_RF[] CodiceComandoRf;

            // tipi degli attivatori Rf in centrale
            public byte[] TipoAttivatoreRf;

            public MACRO_FUNZIONE[] Macro;

            // codice di 4 byte che abilita i comandi Remoti
            public byte[] AbilitazioneComandi;

            // Label dei codici centrale
            public string[] Label_Codici;

            // programmatore orario
            public PROG_ORARIO[] ProgOrario;

            // Label dei chiavi centrale
            public string[] Label_Chiavi;

            public string[] NumeriFonia;

            public string[] NumeriDati;
        }

        public struct PARAM_GENERALI
        {
            public bool InsRapidoForzato;
            public byte AreeInsRapido;
            public byte DurataBloccoTast;
            public byte TentativiBloccoTast;
            public byte DurataSirena;
            /// <summary>
            /// Sixth byte of the general settings block, stored as it is.
            /// </summary>
            public byte pippo;
        }

        /// <summary>
        /// Four time slots of six bytes, one byte holding the weekday bits and the enable flag, two
        /// holiday bytes and an 11-byte description: 38 bytes per program.
        /// </summary>
        public struct PROG_ORARIO
        {
            public ORARIO_PROGRAMMA[] OrarioProgramma;
            public byte GiorniSettimanali;
            public bool Abilitato;
            public byte[] FestiviAbilitati;
            public string Descrizione;
        }

        /// <summary>
        /// Three bytes per output: a packed byte with a 5-bit event and three flags, then
        /// ParamEvento and Durata.
        /// </summary>
        public struct USCITA
        {
            public byte Evento;
            public bool FunzClip;
            public bool StatoRiposo;
            public bool TipoUscita;
            public byte ParamEvento;
            public byte Durata;
        }

        /// <summary>
        /// Five bytes per zone: two packed bytes with the same layout (low nibble, 2-bit field, two
        /// flags), an area byte, a byte split into two message nibbles, and a duration byte.
        /// </summary>
        public struct ZONA
        {
            public byte TipoLinea;
            public byte TipoSegnalazione;
            public bool Esclusione;
            public bool Autoesclusione;
            public byte Aree;
            public byte MessFonia;
            public byte MessSms;
            public byte TipoZona;
            public byte NumeroRitardo;
            public bool InsForzato;
            public bool AreeComuni;
            public byte DurataApertura;
        }

        private PARAMETRI_IMPIANTO m_ParametriImpianto;
        private bool m_statusReceived;
        /// <summary>
        /// Starts empty and is replaced by a full copy of each buffer that Deserialize accepts.
        /// </summary>
        private byte[] bufferParametriImpianto;

        public ParametriImpianto()
        {
            // Before any successful Deserialize, Serialize therefore returns a zero-length array.
            bufferParametriImpianto = new byte[0];
            // Every label starts as an empty string, never null, so callers can read labels before
            // any data has arrived.
            m_ParametriImpianto.Label_Zona = new string[NUMERO_MAX_ZONE] ;
            for (byte i = 0; i < NUMERO_MAX_ZONE; i++)
                m_ParametriImpianto.Label_Zona[i] = string.Empty;

            m_ParametriImpianto.Label_Area = new string[NUMERO_MAX_AREE];
            for (byte i = 0; i < NUMERO_MAX_AREE; i++)
                m_ParametriImpianto.Label_Area[i] = string.Empty;

            m_ParametriImpianto.Label_Comando = new string[NUMERO_MAX_COMANDI];
            for (byte i = 0; i < NUMERO_MAX_COMANDI; i++)
                m_ParametriImpianto.Label_Comando[i] = string.Empty;

            // Each fixed code holds six digits because Deserialize unpacks three bytes into two
            // digits each.
            m_ParametriImpianto.CodiceTecnico.Codice = new byte[6];
            m_ParametriImpianto.CodiceMaster.Codice = new byte[6];
            m_ParametriImpianto.CodiceRemoto.Codice = new byte[6];
            m_ParametriImpianto.CodiceTest.Codice = new byte[6];
            m_ParametriImpianto.CodiceUtente = new CODICE_UTENTE[NUMERO_MAX_CODICI];
            for (byte i = 0; i < NUMERO_MAX_CODICI; i++)
                m_ParametriImpianto.CodiceUtente[i].Codice = new byte[6];
            // The 38 outputs are split into 22 local entries and 16 IOX entries, matching the two
            // loops in Deserialize.
            m_ParametriImpianto.Uscita = new USCITA[NUMERO_MAX_USCITE - 16];
            m_ParametriImpianto.UscitaEx = new USCITA[16];
            m_ParametriImpianto.Zona = new ZONA[NUMERO_MAX_ZONE];

            m_ParametriImpianto.Label_ComandoRf = new string[NUMERO_MAX_COMANDI_RF];
            for (byte i = 0; i < NUMERO_MAX_COMANDI_RF; i++)
                m_ParametriImpianto.Label_ComandoRf[i] = string.Empty;

            // Telecomando labels and TipoComando are sized by the output count, 38, which is also
            // the literal count Deserialize reads for both.
            m_ParametriImpianto.Label_Telecomando = new string[NUMERO_MAX_USCITE];
            for (byte i = 0; i < NUMERO_MAX_USCITE; i++)
                m_ParametriImpianto.Label_Telecomando[i] = string.Empty;

            m_ParametriImpianto.TipoComando = new byte[NUMERO_MAX_USCITE];
            m_ParametriImpianto.TipoComandoRf = new byte[NUMERO_MAX_COMANDI_RF];
            m_ParametriImpianto.ParametriComandoRf = new byte[NUMERO_MAX_COMANDI_RF];
            // Only 32 RF code slots of 4 bytes each are allocated, although the RF label, type and
            // parameter arrays hold 64 entries; Deserialize reads exactly 32 codes.
            m_ParametriImpianto.CodiceComandoRf = new CODICE_RF[32];
            for (byte i = 0; i < 32; i++)
                m_ParametriImpianto.CodiceComandoRf[i].GetByte = new byte[4];
            m_ParametriImpianto.TipoAttivatoreRf = new byte[4];
            m_ParametriImpianto.Macro = new MACRO_FUNZIONE[NUMERO_MAX_MACRO];
            for (byte i = 0; i < NUMERO_MAX_MACRO; i++)
            {
                m_ParametriImpianto.Macro[i].Descrizione = string.Empty;
                // Each macro gets room for exactly the 16 steps that Deserialize reads per macro.
                m_ParametriImpianto.Macro[i].Istruzione = new ISTRUZIONE_MACRO[16];
            }
            m_ParametriImpianto.AbilitazioneComandi = new byte[4];
            m_ParametriImpianto.Label_Codici = new string[NUMERO_MAX_CODICI];
            for (byte i = 0; i < NUMERO_MAX_CODICI; i++)
                m_ParametriImpianto.Label_Codici[i] = string.Empty;
            m_ParametriImpianto.ProgOrario = new PROG_ORARIO[NUMERO_MAX_PROG];
            for (byte i = 0; i < NUMERO_MAX_PROG; i++)
            {
                // Four time slots per program, each with three parameter bytes and two holiday
                // bytes, as Deserialize expects.
                m_ParametriImpianto.ProgOrario[i].OrarioProgramma = new ORARIO_PROGRAMMA[4];
                for (byte j = 0; j < 4; j++)
                {
                    m_ParametriImpianto.ProgOrario[i].OrarioProgramma[j].Parametri = new byte[3];
                }
                m_ParametriImpianto.ProgOrario[i].FestiviAbilitati = new byte[2];
                m_ParametriImpianto.ProgOrario[i].Descrizione = string.Empty;
            }
            m_ParametriImpianto.Label_Chiavi = new string[NUMERO_MAX_CHIAVI];
            for (byte i = 0; i < NUMERO_MAX_CHIAVI; i++)
                m_ParametriImpianto.Label_Chiavi[i] = string.Empty;
            m_ParametriImpianto.NumeriFonia = new string[10];
            for (byte i = 0; i < 10; i++)
                m_ParametriImpianto.NumeriFonia[i] = string.Empty;
            m_ParametriImpianto.NumeriDati = new string[4];
            for (byte i = 0; i < 4; i++)
                m_ParametriImpianto.NumeriDati[i] = string.Empty;
            m_statusReceived = false;
        }

        /// <summary>
        /// Reads up to len bytes from start and stops at the first 0xFF, which marks the end of the
        /// text. For example, bytes 41 42 FF give "AB", and a leading FF gives "". If no FF
        /// appears, all len bytes are kept, so zero bytes become NUL characters in the string.
        /// </summary>
        private string ConvertToString(ref byte[] buffer, short start, byte len)
        {
            byte[] temp = new byte[len];
            for (byte i = 0; i < len; i++)
                temp[i] = 0x00;

            for (byte i = 0; i < len; i++)
            {
                if (buffer[start + i] != 0xff)
                    temp[i] = buffer[start + i];
                else
                {
                    // Shrinking the buffer to i drops the marker and everything after it; when i
                    // is 0 the result is an empty array.
                    Array.Resize<byte>(ref temp, i);
                    break;
                }
            }

            // ASCII decoding turns any byte above 0x7F into '?'.
            return Encoding.ASCII.GetString(temp);
        }
        
        /// <summary>
        /// Returns the stored array itself, so a caller that changes it also changes what later
        /// calls return. Edits made through cParametri_Impianto are not reflected here.
        /// </summary>
        public byte[] Serialize()
        {
                return bufferParametriImpianto;
        }

        public void Deserialize(byte[] buffer)
        {
            // 0x11f2 is 4594, exactly the number of bytes the sections below read. Shorter input
            // is ignored silently, leaving the previous values and statusReceived as they were.
            // Longer input is copied in full, but bytes past 4594 are never decoded.
            if (buffer.Length < 0x11f2)
                return;

            // A short is enough for the offset, since it never passes 4594.
            short start = 0;

            // The copy is taken before parsing so that Serialize returns the bytes exactly as
            // received, extra trailing bytes included.
            bufferParametriImpianto = new byte[buffer.Length];
            for(int i = 0; i < bufferParametriImpianto.Length; i ++)
                bufferParametriImpianto[i] = buffer[i];
            // label zone
            for (int i = 0; i < NUMERO_MAX_ZONE; i++)
            {
                m_ParametriImpianto.Label_Zona[i] = ConvertToString(ref buffer, start, 12);
                start += 12;
            }

            // label aree
            for (int i = 0; i < NUMERO_MAX_AREE; i++)
            {
                m_ParametriImpianto.Label_Area[i] = ConvertToString(ref buffer, start, 12);
                start += 12;
            }

            // label comandi
            for (int i = 0; i < NUMERO_MAX_COMANDI; i++)
            {
                m_ParametriImpianto.Label_Comando[i] = ConvertToString(ref buffer, start, 12);
                start += 12;
            }

            // codice tecnico
            m_ParametriImpianto.CodiceTecnico.Codice[0] = (byte)(buffer[start] / 0x10);
            // Each byte carries two digits: the high nibble then the low nibble. For example, 0x47
            // gives 4 and 7. The post-increment moves the offset only after the second digit of
            // each byte.
            m_ParametriImpianto.CodiceTecnico.Codice[1] = (byte)(buffer[start++] % 0x10);
            m_ParametriImpianto.CodiceTecnico.Codice[2] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceTecnico.Codice[3] = (byte)(buffer[start++] % 0x10);
            m_ParametriImpianto.CodiceTecnico.Codice[4] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceTecnico.Codice[5] = (byte)(buffer[start++] % 0x10);

            // codice master
            m_ParametriImpianto.CodiceMaster.Codice[0] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceMaster.Codice[1] = (byte)(buffer[start++] % 0x10);
            m_ParametriImpianto.CodiceMaster.Codice[2] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceMaster.Codice[3] = (byte)(buffer[start++] % 0x10);
            m_ParametriImpianto.CodiceMaster.Codice[4] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceMaster.Codice[5] = (byte)(buffer[start++] % 0x10);

            // codice remoto
            m_ParametriImpianto.CodiceRemoto.Codice[0] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceRemoto.Codice[1] = (byte)(buffer[start++] % 0x10);
            m_ParametriImpianto.CodiceRemoto.Codice[2] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceRemoto.Codice[3] = (byte)(buffer[start++] % 0x10);
            m_ParametriImpianto.CodiceRemoto.Codice[4] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceRemoto.Codice[5] = (byte)(buffer[start++] % 0x10);

            // codice test
            m_ParametriImpianto.CodiceTest.Codice[0] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceTest.Codice[1] = (byte)(buffer[start++] % 0x10);
            m_ParametriImpianto.CodiceTest.Codice[2] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceTest.Codice[3] = (byte)(buffer[start++] % 0x10);
            m_ParametriImpianto.CodiceTest.Codice[4] = (byte)(buffer[start] / 0x10);
            m_ParametriImpianto.CodiceTest.Codice[5] = (byte)(buffer[start++] % 0x10);

            // codici impianto
            for (int i = 0; i < NUMERO_MAX_CODICI; i++)
            {
                m_ParametriImpianto.CodiceUtente[i].Codice[0] = (byte)(buffer[start] / 0x10);
                m_ParametriImpianto.CodiceUtente[i].Codice[1] = (byte)(buffer[start++] % 0x10);
                m_ParametriImpianto.CodiceUtente[i].Codice[2] = (byte)(buffer[start] / 0x10);
                m_ParametriImpianto.CodiceUtente[i].Codice[3] = (byte)(buffer[start++] % 0x10);
                m_ParametriImpianto.CodiceUtente[i].Codice[4] = (byte)(buffer[start] / 0x10);
                // The fifth and sixth digits come from the same byte, and here the offset moves on
                // a separate line instead of through a post-increment.
                m_ParametriImpianto.CodiceUtente[i].Codice[5] = (byte)(buffer[start] % 0x10);
                start++;
                // Only the low two bits form the level, bit 0x04 is not read, and bits 3 to 7 are
                // single flags. For example, 0x4A gives Livello 2 with InsForzato and InsRapido
                // set.
                m_ParametriImpianto.CodiceUtente[i].Livello = (byte)(buffer[start] % 0x04);
                m_ParametriImpianto.CodiceUtente[i].InsForzato = ((buffer[start] & 0x08) > 0) ? true : false;
                m_ParametriImpianto.CodiceUtente[i].Temp = ((buffer[start] & 0x10) > 0) ? true : false;
                m_ParametriImpianto.CodiceUtente[i].DoppioDis = ((buffer[start] & 0x20) > 0) ? true : false;
                m_ParametriImpianto.CodiceUtente[i].InsRapido = ((buffer[start] & 0x40) > 0) ? true : false;
                m_ParametriImpianto.CodiceUtente[i].Esclusione = ((buffer[start] & 0x80) > 0) ? true : false;
                start++;
                m_ParametriImpianto.CodiceUtente[i].Aree = buffer[start++];

            }

            //configurazione uscite
            for (int i = 0; i < (NUMERO_MAX_USCITE - 16); i++)
            {
                // The low five bits are the event (0 to 31), and bits 5, 6 and 7 are the three
                // flags. For example, 0xA3 gives Evento 3, FunzClip true and TipoUscita true.
                m_ParametriImpianto.Uscita[i].Evento = (byte)(buffer[start] % 0x20);
                m_ParametriImpianto.Uscita[i].FunzClip = ((buffer[start] & 0x20) > 0) ? true : false;
                m_ParametriImpianto.Uscita[i].StatoRiposo = ((buffer[start] & 0x40) > 0) ? true : false;
                m_ParametriImpianto.Uscita[i].TipoUscita = ((buffer[start] & 0x80) > 0) ? true : false;
                start++;
                m_ParametriImpianto.Uscita[i].ParamEvento = buffer[start++];
                m_ParametriImpianto.Uscita[i].Durata = buffer[start++];
            }

            //configurazione uscite IOX
            for (int i = 0; i < 16; i++)
            {
                m_ParametriImpianto.UscitaEx[i].Evento = (byte)(buffer[start] % 0x20);
                m_ParametriImpianto.UscitaEx[i].FunzClip = ((buffer[start] & 0x20) > 0) ? true : false;
                m_ParametriImpianto.UscitaEx[i].StatoRiposo = ((buffer[start] & 0x40) > 0) ? true : false;
                m_ParametriImpianto.UscitaEx[i].TipoUscita = ((buffer[start] & 0x80) > 0) ? true : false;
                start++;
                m_ParametriImpianto.UscitaEx[i].ParamEvento = buffer[start++];
                m_ParametriImpianto.UscitaEx[i].Durata = buffer[start++];
            }

            // configurazione ZONE
            for (int i = 0; i < NUMERO_MAX_ZONE; i++)
            {
                // Low nibble is the line type, bits 4 and 5 the signalling type, bit 6 exclusion
                // and bit 7 auto-exclusion. For example, 0x9B gives TipoLinea 11, TipoSegnalazione
                // 1 and Autoesclusione true.
                m_ParametriImpianto.Zona[i].TipoLinea = (byte)(buffer[start] % 0x10);
                m_ParametriImpianto.Zona[i].TipoSegnalazione = (byte)((buffer[start] / 0x10) % 0x04);
                m_ParametriImpianto.Zona[i].Esclusione = ((buffer[start] & 0x40) > 0) ? true : false;
                m_ParametriImpianto.Zona[i].Autoesclusione = ((buffer[start] & 0x80) > 0) ? true : false;
                start++;
                m_ParametriImpianto.Zona[i].Aree = buffer[start++];
                // One byte holds both message numbers: the low nibble for voice and the high
                // nibble for SMS, each from 0 to 15.
                m_ParametriImpianto.Zona[i].MessFonia = (byte)(buffer[start] % 0x10);
                m_ParametriImpianto.Zona[i].MessSms = (byte)(buffer[start] / 0x10);
                start++;
                // Same bit layout as the first zone byte: zone type in the low nibble, delay
                // number in bits 4 and 5, then two flags.
                m_ParametriImpianto.Zona[i].TipoZona = (byte)(buffer[start] % 0x10);
                m_ParametriImpianto.Zona[i].NumeroRitardo = (byte)((buffer[start] / 0x10) % 0x04);
                m_ParametriImpianto.Zona[i].InsForzato = ((buffer[start] & 0x40) > 0) ? true : false;
                m_ParametriImpianto.Zona[i].AreeComuni = ((buffer[start] & 0x80) > 0) ? true : false;
                start++;
                m_ParametriImpianto.Zona[i].DurataApertura = buffer[start++];
            }

            // dati di configurazione generali
            m_ParametriImpianto.ParametriGenerali.InsRapidoForzato = ((buffer[start++] & 0x04) > 0) ? true : false;
            m_ParametriImpianto.ParametriGenerali.AreeInsRapido = buffer[start++];
            m_ParametriImpianto.ParametriGenerali.DurataBloccoTast = buffer[start++];
            m_ParametriImpianto.ParametriGenerali.TentativiBloccoTast = buffer[start++];
            m_ParametriImpianto.ParametriGenerali.DurataSirena = buffer[start++];
            m_ParametriImpianto.ParametriGenerali.pippo = buffer[start++];

            // Label dei comandi
            for (int i = 0; i < 64; i++)
            {
                m_ParametriImpianto.Label_ComandoRf[i] = ConvertToString(ref buffer, start, 12);
                start += 12;
            }

            // Label dei comandi
            for (int i = 0; i < 38; i++)
            {
                m_ParametriImpianto.Label_Telecomando[i] = ConvertToString(ref buffer, start, 12);
                start += 12;
            }

            // tipo comandi
            for (int i = 0; i < 38; i++)
                m_ParametriImpianto.TipoComando[i] = buffer[start++];

            // tipo comandi RF
            for (int i = 0; i < 64; i++)
                m_ParametriImpianto.TipoComandoRf[i] = buffer[start++];

            // dati di configurazione comando RF
            for (int i = 0; i < 64; i++)
                m_ParametriImpianto.ParametriComandoRf[i] = buffer[start++];

            // codice comandi RF
            for (int i = 0; i < 32; i++)
            {
                for (int j = 0; j < 4; j++)
                {
                    m_ParametriImpianto.CodiceComandoRf[i].GetByte[j] = buffer[start++];
                }
            }

            // dati di tipo attivazione comando RF
            for (int i = 0; i < 4; i++)
                m_ParametriImpianto.TipoAttivatoreRf[i] = buffer[start++];

            // configurazione dati dei macro
            for (int i = 0; i < NUMERO_MAX_MACRO; i++)
            {
                // Low nibble is the macro type, bit 4 is the code-required flag and bit 5 the
                // enable flag; bits 6 and 7 are ignored.
                m_ParametriImpianto.Macro[i].TipoMacro = (byte)(buffer[start] % 0x10);
                m_ParametriImpianto.Macro[i].CodiceRichiesto = ((buffer[start] & 0x10) > 0) ? true : false;
                m_ParametriImpianto.Macro[i].Abilitato = ((buffer[start] & 0x20) > 0) ? true : false;
                start++;
                m_ParametriImpianto.Macro[i].Icona = buffer[start++];
                m_ParametriImpianto.Macro[i].Descrizione = ConvertToString(ref buffer, start, 16);
                start += 16;
                for (int j = 0; j < 16; j++)
                {
                    // Param2 is read before Param1, so the order of these two lines matches the
                    // byte order.
                    m_ParametriImpianto.Macro[i].Istruzione[j].Param2 = buffer[start++];
                    m_ParametriImpianto.Macro[i].Istruzione[j].Param1 = buffer[start++];
                }
            }

            // abilitazione remota dei comandi
            for (int i = 0; i < 4; i++)
                m_ParametriImpianto.AbilitazioneComandi[i] = buffer[start++];

            // Label dei codici
            for (int i = 0; i < 32; i++)
            {
                // Code labels are 10 bytes each, shorter than the 12-byte zone and command labels.
                m_ParametriImpianto.Label_Codici[i] = ConvertToString(ref buffer, start, 10);
                start += 10;
            }

            // programmatore orario
            for (int i = 0; i < 8; i++)
            {
                for (int j = 0; j < 4; j++)
                {
                    // Each slot is six consecutive bytes; four slots take 24 bytes before the
                    // weekday byte.
                    m_ParametriImpianto.ProgOrario[i].OrarioProgramma[j].Ora = buffer[start++];
                    m_ParametriImpianto.ProgOrario[i].OrarioProgramma[j].Minuti = buffer[start++];
                    m_ParametriImpianto.ProgOrario[i].OrarioProgramma[j].Attivita = buffer[start++];
                    m_ParametriImpianto.ProgOrario[i].OrarioProgramma[j].Parametri[0] = (byte)buffer[start++];
                    m_ParametriImpianto.ProgOrario[i].OrarioProgramma[j].Parametri[1] = (byte)buffer[start++];
                    m_ParametriImpianto.ProgOrario[i].OrarioProgramma[j].Parametri[2] = (byte)buffer[start++];
                }
                // The low seven bits are the weekday mask (taking the value modulo 128 drops bit
                // 7), and bit 7 alone is the enable flag. For example, 0x9F gives
                // GiorniSettimanali 0x1F and Abilitato true.
                m_ParametriImpianto.ProgOrario[i].GiorniSettimanali = (byte)(buffer[start] % 128);
                m_ParametriImpianto.ProgOrario[i].Abilitato = ((buffer[start] & 0x80) > 0) ? true : false;
                start++;
                m_ParametriImpianto.ProgOrario[i].FestiviAbilitati[0] = (byte)buffer[start++];
                m_ParametriImpianto.ProgOrario[i].FestiviAbilitati[1] = (byte)buffer[start++];
                // The 11-byte description closes each 38-byte program record.
                m_ParametriImpianto.ProgOrario[i].Descrizione = ConvertToString(ref buffer, start, 11);
                start += 11;
            }

            // Label delle chiavi
            for (int i = 0; i < 24; i++)
            {
                // Key labels are 8 bytes each.
                m_ParametriImpianto.Label_Chiavi[i] = ConvertToString(ref buffer, start, 8);
                start += 8;
            }

            // Ten 12-byte voice numbers, then four 9-byte data numbers, close the block at offset
            // 4594.
            for (int i = 0; i < 10; i++)
            {
                m_ParametriImpianto.NumeriFonia[i] = ConvertToString(ref buffer, start, 12);
                start += 12;
            }
            for (int i = 0; i < 4; i++)
            {
                m_ParametriImpianto.NumeriDati[i] = ConvertToString(ref buffer, start, 9);
                start += 9;
            }
            // Set only after every section has been read, and never set back to false by this
            // class.
            m_statusReceived = true;
        }

        /// <summary>
        /// The getter returns a copy of the struct, but its arrays are shared references, so
        /// changing an array element through the result changes the stored data, while assigning a
        /// field on the copy does not. Deserialize writes into the existing arrays, so a value set
        /// here needs arrays at least as large as the constructor's, or the next Deserialize
        /// throws.
        /// </summary>
        public PARAMETRI_IMPIANTO cParametri_Impianto
        { 
            get { return m_ParametriImpianto; } 
            set { m_ParametriImpianto = value; }
        }

        /// <summary>
        /// True once at least one buffer of the minimum length has been decoded.
        /// </summary>
        public bool statusReceived
        {
            get { return m_statusReceived; }
        }
    }
}
