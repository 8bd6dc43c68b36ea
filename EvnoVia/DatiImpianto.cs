/*
 * Decodes a fixed-layout byte frame describing an alarm panel's state into the nested
 * DATI_IMPIANTO struct, and keeps an exact copy of the frame it came from. The constructor must
 * run first because it allocates every array field, and those array lengths set how many bytes
 * each block consumes, so they define the frame layout. Deserialize walks the frame with one
 * running offset, copying bytes or unpacking bit flags into fields, and then marks the status as
 * received. Serialize hands back the stored copy, and Equals compares a new frame against it byte
 * by byte. The parsed struct and the raw copy are the state every member shares.
 */
namespace EvnoVia
{
    public class DatiImpianto
    {
        /// <summary>
        /// Parsed view of the last accepted frame; Deserialize fills its arrays in place, so they
        /// keep the lengths the constructor gave them unless the setter replaces the struct.
        /// </summary>
        private DATI_IMPIANTO m_DatiImpianto;
        /// <summary>
        /// Goes from false to true only at the end of a Deserialize that passes the length check;
        /// nothing in the class sets it back to false.
        /// </summary>
        private bool m_statusReceived;
        /// <summary>
        /// Exact copy of the last frame that passed the length check, including any bytes beyond
        /// those Deserialize decodes; empty until then.
        /// </summary>
        private byte[] bufferDati_Impianto;

        /// <summary>
        /// Allocates every array in the struct, since a default DATI_IMPIANTO holds null arrays and
        /// Deserialize reads each array's Length to know how many bytes to take. These sizes plus
        /// the single-byte fields add up to the 226 bytes the parse consumes (offsets 0 to 225),
        /// and changing any size shifts every field after it in the frame.
        /// </summary>
        public DatiImpianto()
        {
            // Starts empty, so Serialize returns a zero-length array and Equals returns false
            // before any frame is stored.
            bufferDati_Impianto = new byte[0];
            // Writing through the field rather than the cDati_Impianto property lets these nested
            // struct members be set in place; through the property getter they would belong to a
            // copy and the assignment would not compile.
            this.m_DatiImpianto.DatiGsm.ScadenzaSim = new byte[2];
            this.m_DatiImpianto.DatiGsm.CreditoResiduo = new byte[2];
            this.m_DatiImpianto.StatoZone = new byte[8];
            this.m_DatiImpianto.StatoZoneTamper = new byte[8];
            this.m_DatiImpianto.ZoneIncluse = new byte[8];
            this.m_DatiImpianto.ZoneChime = new byte[8];
            this.m_DatiImpianto.ZoneUtilizzate = new byte[8];
            this.m_DatiImpianto.ZoneModuliRf = new byte[4];
            this.m_DatiImpianto.ZoneMancatoIns = new byte[8];
            this.m_DatiImpianto.UsciteComando = new byte[10];
            this.m_DatiImpianto.Telecomandi = new byte[5];
            this.m_DatiImpianto.TipoTelecomandi = new byte[5];
            this.m_DatiImpianto.ComandiRf = new byte[8];
            this.m_DatiImpianto.ZoneAllarme = new byte[8];
            this.m_DatiImpianto.MemAllarmeZone = new byte[8];
            this.m_DatiImpianto.MemTamperZone = new byte[8];
            this.m_DatiImpianto.MemoriaModuli = new byte[6];
            this.m_DatiImpianto.CodiciTemporanei = new byte[4];
            this.m_DatiImpianto.StatoTamperModuli = new byte[5];
            this.m_DatiImpianto.NoTestZoneRf = new byte[8];
            this.m_DatiImpianto.StatoBatteriaZoneRf = new byte[8];
            this.m_DatiImpianto.StatoSirene = new byte[4];
            this.m_DatiImpianto.StatoComandiRf = new byte[16];
            this.m_DatiImpianto.StatoUsciteEx = new byte[6];
            this.m_DatiImpianto.ZoneInserite = new byte[8];
            this.m_DatiImpianto.TipoComandiRf = new byte[8];
            this.m_DatiImpianto.ComandiDimmerabili = new byte[8];
            this.m_DatiImpianto.FlashProgram = new byte[3];

            this.m_statusReceived = false;
        }

        /// <summary>
        /// Returns the stored frame array itself, not a copy, so a caller that changes its bytes
        /// also changes what Equals later compares against; before any accepted frame it is empty.
        /// </summary>
        public byte[] Serialize()
        {
            return bufferDati_Impianto;
        }

        /// <summary>
        /// Reads fields strictly in frame order with one running offset, so each statement depends
        /// on how many bytes all earlier ones took. A short frame leaves both the parsed struct and
        /// the stored copy untouched, and a null frame throws NullReferenceException at the length
        /// check.
        /// </summary>
        public void Deserialize(byte[] buffer)
        {
            // A frame of 228 bytes or more covers all 226 bytes read below, so no index runs past
            // the end; a shorter frame returns with statusReceived unchanged.
            if (buffer.Length < 228)
                return;

            // A short is wide enough, since the offset ends at 226.
            short iPointer = 0;

            // The whole frame is copied, trailing bytes included, so Equals later compares its
            // full length.
            bufferDati_Impianto = new byte[buffer.Length];

            for (int i = 0; i < bufferDati_Impianto.Length; i++)
            {
                bufferDati_Impianto[i] = buffer[i];
            }
            
            //Tipo Centrale
            this.m_DatiImpianto.TipoCentrale = buffer[iPointer++];

            //Stato Impianto
            this.m_DatiImpianto.StatoImpianto = buffer[iPointer++];
            
            //Scadenza Sim
            this.m_DatiImpianto.DatiGsm.ScadenzaSim[0] = buffer[iPointer++];
            // Offsets 2 and 3 hold the two SIM expiry bytes as received, with no byte order
            // applied; the credit bytes at offsets 5 and 6 are kept the same way.
            this.m_DatiImpianto.DatiGsm.ScadenzaSim[1] = buffer[iPointer++];

            //Segnale
            this.m_DatiImpianto.DatiGsm.Segnale = buffer[iPointer++];

            //Credito Residuo
            this.m_DatiImpianto.DatiGsm.CreditoResiduo[0] = buffer[iPointer++];
            this.m_DatiImpianto.DatiGsm.CreditoResiduo[1] = buffer[iPointer++];

            //Tipo Rete
            this.m_DatiImpianto.DatiGsm.TipoRete = buffer[iPointer++];

            //Stato Rete
            this.m_DatiImpianto.DatiGsm.StatoRete = buffer[iPointer++];

            //Stato Zone
            for (int i = 0; i < this.m_DatiImpianto.StatoZone.Length; i++)
                this.m_DatiImpianto.StatoZone[i] = buffer[iPointer++];

            //Stato Tamper Zone
            for (int i = 0; i < this.m_DatiImpianto.StatoZoneTamper.Length; i++)
                this.m_DatiImpianto.StatoZoneTamper[i] = buffer[iPointer++];

            //Zone Incluse
            for (int i = 0; i < this.m_DatiImpianto.ZoneIncluse.Length; i++)
                this.m_DatiImpianto.ZoneIncluse[i] = buffer[iPointer++];


            //Zone Chime
            for (int i = 0; i < this.m_DatiImpianto.ZoneChime.Length; i++)
                this.m_DatiImpianto.ZoneChime[i] = buffer[iPointer++];

            //Zone Utilizzate
            for (int i = 0; i < this.m_DatiImpianto.ZoneUtilizzate.Length; i++)
                this.m_DatiImpianto.ZoneUtilizzate[i] = buffer[iPointer++];

            //Durata Ritardo
            this.m_DatiImpianto.DurataRitardo = buffer[iPointer++];

            //Impianto Effettivo
            this.m_DatiImpianto.ImpiantoEff = buffer[iPointer++];

            //Aree Inserimento Rapido
            this.m_DatiImpianto.AreeInsRapido = buffer[iPointer++];

            //Stato
            this.m_DatiImpianto.Stato.RitardoIngresso = (buffer[iPointer] & 1) > 0;
            this.m_DatiImpianto.Stato.RitardoUscita = (buffer[iPointer] & 2) > 0;
            this.m_DatiImpianto.Stato.GsmEscluso = (buffer[iPointer] & 4) > 0;
            this.m_DatiImpianto.Stato.PstnEsclusa = (buffer[iPointer] & 8) > 0;
            this.m_DatiImpianto.Stato.SoloPstn = (buffer[iPointer] & 16) > 0;
            this.m_DatiImpianto.Stato.CodiceLungo = (buffer[iPointer] & 32) > 0;
            this.m_DatiImpianto.Stato.Autocoercizione = (buffer[iPointer] & 64) > 0;
            this.m_DatiImpianto.Stato.AllarmeInCorso = (buffer[iPointer] & 128) > 0;
            // The offset moves only after all eight flags have been taken from byte 52, bit 0
            // (mask 1) through bit 7 (mask 128); for example, a value of 0x81 sets RitardoIngresso
            // and AllarmeInCorso and clears the other six.
            iPointer++;
            // Byte 53 holds the alarm and trouble flags, in the same bit-0-first order.
            this.m_DatiImpianto.Stato.MancatoIns = (buffer[iPointer] & 1) > 0;
            this.m_DatiImpianto.Stato.ProgrammazioneLocale = (buffer[iPointer] & 2) > 0;
            this.m_DatiImpianto.Stato.ChiamataRemota = (buffer[iPointer] & 4) > 0;
            this.m_DatiImpianto.Stato.CicloChiamate = (buffer[iPointer] & 8) > 0;
            this.m_DatiImpianto.Stato.AllarmeRete = (buffer[iPointer] & 16) > 0;
            this.m_DatiImpianto.Stato.AllarmeLinea = (buffer[iPointer] & 32) > 0;
            this.m_DatiImpianto.Stato.AllarmeGsm = (buffer[iPointer] & 64) > 0;
            this.m_DatiImpianto.Stato.AllarmeBatteria = (buffer[iPointer] & 128) > 0;
            iPointer++;
            // Byte 54 is the last flag byte; the byte after it, at offset 55, is kept whole as
            // ReadProgramStatus rather than split into bits.
            this.m_DatiImpianto.Stato.SimScaduta = (buffer[iPointer] & 1) > 0;
            this.m_DatiImpianto.Stato.InvioComandoRf = (buffer[iPointer] & 2) > 0;
            this.m_DatiImpianto.Stato.ProgramLoaded = (buffer[iPointer] & 4) > 0;
            this.m_DatiImpianto.Stato.LoadLog = (buffer[iPointer] & 8) > 0;
            this.m_DatiImpianto.Stato.InsForzato = (buffer[iPointer] & 16) > 0;
            this.m_DatiImpianto.Stato.LogCancellato = (buffer[iPointer] & 32) > 0;
            this.m_DatiImpianto.Stato.EmulazioneTastiera = (buffer[iPointer] & 64) > 0;
            this.m_DatiImpianto.Stato.RemoteControl = (buffer[iPointer] & 128) > 0;
            iPointer++;
            this.m_DatiImpianto.Stato.ReadProgramStatus = buffer[iPointer++];

            //Moduli Ingressi
            this.m_DatiImpianto.ModuliIngressi = buffer[iPointer++];

            //Moduli RF
            this.m_DatiImpianto.ModuliRf = buffer[iPointer++];

            //Zone Moduli RF
            for (int i = 0; i < this.m_DatiImpianto.ZoneModuliRf.Length; i++)
                this.m_DatiImpianto.ZoneModuliRf[i] = buffer[iPointer++];

            //Zone Tastiera
            this.m_DatiImpianto.ZoneTastiera = buffer[iPointer++];

            //Zone Tribilanciate
            this.m_DatiImpianto.ZoneTribilanciate = buffer[iPointer++];

            //Zone Mancato Inserimento
            for (int i = 0; i < this.m_DatiImpianto.ZoneMancatoIns.Length; i++)
                this.m_DatiImpianto.ZoneMancatoIns[i] = buffer[iPointer++];

            //Comandi
            this.m_DatiImpianto.Comandi.COM1 = (buffer[iPointer] & 1) > 0;
            this.m_DatiImpianto.Comandi.COM2 = (buffer[iPointer] & 2) > 0;
            this.m_DatiImpianto.Comandi.COM3 = (buffer[iPointer] & 4) > 0;
            this.m_DatiImpianto.Comandi.COM4 = (buffer[iPointer] & 8) > 0;
            this.m_DatiImpianto.Comandi.COM5 = (buffer[iPointer] & 16) > 0;
            this.m_DatiImpianto.Comandi.COM6 = (buffer[iPointer] & 32) > 0;
            this.m_DatiImpianto.Comandi.COM7 = (buffer[iPointer] & 64) > 0;
            this.m_DatiImpianto.Comandi.COM8 = (buffer[iPointer] & 128) > 0;
            iPointer++;
            // Only bits 0 and 1 of byte 73 are read, as COM9 and COM10; its other six bits are
            // ignored, and COM11 to COM16 are never assigned here.
            this.m_DatiImpianto.Comandi.COM9 = (buffer[iPointer] & 1) > 0;
            this.m_DatiImpianto.Comandi.COM10 = (buffer[iPointer] & 2) > 0;
            // Both command bytes are consumed even though the second carries only two flags, which
            // keeps TipoComandi at offset 74.
            iPointer++;

            //Tipo Comandi
            this.m_DatiImpianto.TipoComandi.COM1 = (buffer[iPointer] & 1) > 0;
            this.m_DatiImpianto.TipoComandi.COM2 = (buffer[iPointer] & 2) > 0;
            this.m_DatiImpianto.TipoComandi.COM3 = (buffer[iPointer] & 4) > 0;
            this.m_DatiImpianto.TipoComandi.COM4 = (buffer[iPointer] & 8) > 0;
            this.m_DatiImpianto.TipoComandi.COM5 = (buffer[iPointer] & 16) > 0;
            this.m_DatiImpianto.TipoComandi.COM6 = (buffer[iPointer] & 32) > 0;
            this.m_DatiImpianto.TipoComandi.COM7 = (buffer[iPointer] & 64) > 0;
            this.m_DatiImpianto.TipoComandi.COM8 = (buffer[iPointer] & 128) > 0;
            iPointer++;
            // TipoComandi uses the same packing as Comandi, with bits 0 and 1 of byte 75 as COM9
            // and COM10, so StatoUscite starts at offset 76.
            this.m_DatiImpianto.TipoComandi.COM9 = (buffer[iPointer] & 1) > 0;
            this.m_DatiImpianto.TipoComandi.COM10 = (buffer[iPointer] & 2) > 0;
            iPointer++;

            //Stato Uscite
            this.m_DatiImpianto.StatoUscite.ValW1 = buffer[iPointer++];
            // StatoUscite takes offsets 76 to 80, ValW1 first and ValB last, so UsciteComando
            // starts at offset 81.
            this.m_DatiImpianto.StatoUscite.ValW2 = buffer[iPointer++];
            this.m_DatiImpianto.StatoUscite.ValW3 = buffer[iPointer++];
            this.m_DatiImpianto.StatoUscite.ValW4 = buffer[iPointer++];
            this.m_DatiImpianto.StatoUscite.ValB = buffer[iPointer++];

            //Uscite Comando
            for (int i = 0; i < this.m_DatiImpianto.UsciteComando.Length; i++)
                this.m_DatiImpianto.UsciteComando[i] = buffer[iPointer++];

            //Codice Doppia Disponibilit
            this.m_DatiImpianto.CodiceDoppioDis = buffer[iPointer++];

            //Telecomandi
            for (int i = 0; i < this.m_DatiImpianto.Telecomandi.Length; i++)
                this.m_DatiImpianto.Telecomandi[i] = buffer[iPointer++];

            //Tipo Telecomandi
            for (int i = 0; i < this.m_DatiImpianto.TipoTelecomandi.Length; i++)
                this.m_DatiImpianto.TipoTelecomandi[i] = buffer[iPointer++];

            //Comandi RF
            for (int i = 0; i < this.m_DatiImpianto.ComandiRf.Length; i++)
                this.m_DatiImpianto.ComandiRf[i] = buffer[iPointer++];

            //Zone Allarme
            for (int i = 0; i < this.m_DatiImpianto.ZoneAllarme.Length; i++)
                this.m_DatiImpianto.ZoneAllarme[i] = buffer[iPointer++];

            //Memoria Allarme Zone
            for (int i = 0; i < this.m_DatiImpianto.MemAllarmeZone.Length; i++)
                this.m_DatiImpianto.MemAllarmeZone[i] = buffer[iPointer++];

            //Memoria Tamper Zone
            for (int i = 0; i < this.m_DatiImpianto.MemTamperZone.Length; i++)
                this.m_DatiImpianto.MemTamperZone[i] = buffer[iPointer++];

            //Memoria Anomalie
            this.m_DatiImpianto.MemoriaAnomalie = buffer[iPointer++];

            //Memoria Moduli
            for (int i = 0; i < this.m_DatiImpianto.MemoriaModuli.Length; i++)
                this.m_DatiImpianto.MemoriaModuli[i] = buffer[iPointer++];

            //Codici Temporanei
            for (int i = 0; i < this.m_DatiImpianto.CodiciTemporanei.Length; i++)
                this.m_DatiImpianto.CodiciTemporanei[i] = buffer[iPointer++];

            //Puntatore Archivio
            this.m_DatiImpianto.PuntatoreArchivio = buffer[iPointer++];

            //Versione Firmware
            this.m_DatiImpianto.VerFirmware = buffer[iPointer++];

            //Stato Tamper Moduli
            for (int i = 0; i < this.m_DatiImpianto.StatoTamperModuli.Length; i++)
                this.m_DatiImpianto.StatoTamperModuli[i] = buffer[iPointer++];

            //Anomalie
            this.m_DatiImpianto.Anomalie = buffer[iPointer++];

            //Stato Alimentatori
            this.m_DatiImpianto.StatoAlimentatori = buffer[iPointer++];

            //No Test Zone RF
            for (int i = 0; i < this.m_DatiImpianto.NoTestZoneRf.Length; i++)
                this.m_DatiImpianto.NoTestZoneRf[i] = buffer[iPointer++];

            //Stato Batteria Zone RF
            for (int i = 0; i < this.m_DatiImpianto.StatoBatteriaZoneRf.Length; i++)
                this.m_DatiImpianto.StatoBatteriaZoneRf[i] = buffer[iPointer++];

            //Stato Sirene
            for (int i = 0; i < this.m_DatiImpianto.StatoSirene.Length; i++)
                this.m_DatiImpianto.StatoSirene[i] = buffer[iPointer++];

            //Stato comandi RF
            for (int i = 0; i < this.m_DatiImpianto.StatoComandiRf.Length; i++)
                this.m_DatiImpianto.StatoComandiRf[i] = buffer[iPointer++];

            //Bus 485
            this.m_DatiImpianto.Bus485_Status = buffer[iPointer++];

            //Stato uscite Ex
            for (int i = 0; i < this.m_DatiImpianto.StatoUsciteEx.Length; i++)
                this.m_DatiImpianto.StatoUsciteEx[i] = buffer[iPointer++];

            //Zone inserite
            for (int i = 0; i < this.m_DatiImpianto.ZoneInserite.Length; i++)
                this.m_DatiImpianto.ZoneInserite[i] = buffer[iPointer++];

            //Tipo comandi RF
            for (int i = 0; i < this.m_DatiImpianto.TipoComandiRf.Length; i++)
                this.m_DatiImpianto.TipoComandiRf[i] = buffer[iPointer++];

            //Tipo ricevitore RF
            this.m_DatiImpianto.TipoRicevitoreRf = buffer[iPointer++];

            //Comandi dimmerabili
            for (int i = 0; i < this.m_DatiImpianto.ComandiDimmerabili.Length; i++)
                this.m_DatiImpianto.ComandiDimmerabili[i] = buffer[iPointer++];

            //Programmi orario RF
            this.m_DatiImpianto.ProgrammiOrario = buffer[iPointer++];

            //Flash Program
            for (int i = 0; i < this.m_DatiImpianto.FlashProgram.Length; i++)
                this.m_DatiImpianto.FlashProgram[i] = buffer[iPointer++];

            // Set only after every field has been read; the last block, FlashProgram, ends at
            // offset 225.
            m_statusReceived = true;
        }

        /// <summary>
        /// Overloads rather than overrides object.Equals, comparing a candidate frame against the
        /// stored copy. Only the stored length is compared, so a longer candidate whose first bytes
        /// match returns true: a stored 230-byte frame against a 240-byte candidate checks indices
        /// 0 to 229 and ignores the rest.
        /// </summary>
        public bool Equals(byte[] buffer)
        {
            // With no accepted frame stored (the initial empty array), nothing can match, so any
            // candidate gives false.
            if (bufferDati_Impianto.Length < 228)
                return false;

            // A null or shorter candidate fails before the loop, which also keeps buffer[i] in
            // range.
            if (buffer == null || buffer.Length < bufferDati_Impianto.Length)
                return false;

            // Returns false at the first differing byte.
            for (int i = 0; i < bufferDati_Impianto.Length; i++)
            {
                if (bufferDati_Impianto[i] != buffer[i])
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Because DATI_IMPIANTO is a struct, the getter returns a copy, but its array fields still
        /// refer to the arrays Deserialize fills. Changing an element through the copy therefore
        /// changes this object's state, and a later Deserialize overwrites it. The setter replaces
        /// the whole struct; arrays of other lengths shift the offsets Deserialize reads, and null
        /// arrays make it throw.
        /// </summary>
        public DATI_IMPIANTO cDati_Impianto
        {
            get { return m_DatiImpianto; }
            set { m_DatiImpianto = value; }
        }

        /// <summary>
        /// True once any frame has passed Deserialize's length check; read-only from outside the
        /// class.
        /// </summary>
        public bool statusReceived
        {
            get { return m_statusReceived; }
        }

        /// <summary>
        /// Holds sixteen flags, but Deserialize fills only COM1 to COM10 from two bytes, so COM11
        /// to COM16 keep whatever the struct last held, false by default.
        /// </summary>
        public struct COMANDI
        {
            public bool COM1;
            public bool COM2;
            public bool COM3;
            public bool COM4;
            public bool COM5;
            public bool COM6;
            public bool COM7;
            public bool COM8;
            public bool COM9;
            public bool COM10;
            public bool COM11;
            public bool COM12;
            public bool COM13;
            public bool COM14;
            public bool COM15;
            public bool COM16;
        }

        /// <summary>
        /// Each field takes one whole byte of the frame, kept as received.
        /// </summary>
        public struct COMANDI_WIRED
        {
            public byte ValW1;		
            public byte ValW2;		
            public byte ValW3;		
            public byte ValW4;		
            public byte ValB;		
        }

        /// <summary>
        /// The two array fields are null until allocated; the DatiImpianto constructor gives each
        /// of them two bytes.
        /// </summary>
        public struct DATI_GSM
        {
            public byte[] ScadenzaSim;
            public byte Segnale;
            public byte[] CreditoResiduo;
            public byte TipoRete;
            public byte StatoRete;
        }

        /// <summary>
        /// Field order here matches the read order in Deserialize, but the frame layout comes from
        /// the order of statements there, not from this declaration; the bracketed sizes in the
        /// comments are the lengths the constructor allocates.
        /// </summary>
        public struct DATI_IMPIANTO
        {
            public byte TipoCentrale;
            public byte StatoImpianto;
            public DATI_GSM DatiGsm;
            public byte[] StatoZone;//     [8]; //Zone allarme
            public byte[] StatoZoneTamper;//[8]; //Zone tamper 
            public byte[] ZoneIncluse;//    [8]; bits 0..7 su 0: esclusa, su 1: inclusa
            public byte[] ZoneChime;//      [8]; bits 0..7 su 0: non chime, su 1: chime
            public byte[] ZoneUtilizzate;//[8]; //Bits settati se usata
            public byte DurataRitardo;
            public byte ImpiantoEff;
            public byte AreeInsRapido;
            /// <summary>
            /// Unpacked from three flag bytes plus one whole byte, at offsets 52 to 55.
            /// </summary>
            public STATO Stato;
            public byte ModuliIngressi;
            public byte ModuliRf;
            public byte[] ZoneModuliRf;// [4];
            public byte ZoneTastiera;
            public byte ZoneTribilanciate;
            public byte[] ZoneMancatoIns;// [8];
            /// <summary>
            /// Comandi and TipoComandi share the COMANDI shape and the same bit packing, at offsets
            /// 72 to 73 and 74 to 75.
            /// </summary>
            public COMANDI Comandi;
            public COMANDI TipoComandi;
            public COMANDI_WIRED StatoUscite;
            public byte[] UsciteComando;//  [10];
            public byte CodiceDoppioDis;
            public byte[] Telecomandi; //[5];
            public byte[] TipoTelecomandi;// [5];
            public byte[] ComandiRf; //[8];
            public byte[] ZoneAllarme; //[8];
            public byte[] MemAllarmeZone;// [8];
            public byte[] MemTamperZone;//[8];
            public byte MemoriaAnomalie;
            public byte[] MemoriaModuli;//[6];
            public byte[] CodiciTemporanei; //[4];
            public byte PuntatoreArchivio;
            public byte VerFirmware;
            public byte[] StatoTamperModuli; //[5];
            public byte Anomalie;
            public byte StatoAlimentatori;
	        public byte[] NoTestZoneRf;//[8];
	        public byte[] StatoBatteriaZoneRf;//[8];
	        public byte[] StatoSirene;//[4];
	        public byte[] StatoComandiRf;//[16];
	        public byte Bus485_Status;
	        public byte[] StatoUsciteEx;//[6];
	        public byte[] ZoneInserite;//[8]; 
            public byte[] TipoComandiRf; //[8]; 
	        public byte TipoRicevitoreRf;
	        public byte[] ComandiDimmerabili; //[8];
	        public byte ProgrammiOrario;
	        public byte[] FlashProgram; //[3];
        }

        /// <summary>
        /// Holds twenty-four bools, one per bit of three frame bytes in declaration order, followed
        /// by one whole byte.
        /// </summary>
        public struct STATO
        {
            public bool RitardoIngresso;  //Ritardo in ingresso
            public bool RitardoUscita;	//Ritardo in uscita
            public bool GsmEscluso;	//Esclusione telefonate GSM
            public bool PstnEsclusa;		//Esclusione telefonate fisso
            public bool SoloPstn;		//Solo chiamate PSTN
            public bool CodiceLungo;		//Codice Master lungo (primo codice)
            public bool Autocoercizione;	//Autocoercizione inserita
            public bool AllarmeInCorso;		//All in corso
            public bool MancatoIns;		//Mancato inserimento
            public bool ProgrammazioneLocale;	//Programazione locale inserita con tastiera
            public bool ChiamataRemota;		//Chiamata remota in corso
            public bool CicloChiamate;		//Ciclo chiamate in corso
            public bool AllarmeRete;		//Allarme rete
            public bool AllarmeLinea;		//Allarme linea
            public bool AllarmeGsm;		//Anomalia GSM
            public bool AllarmeBatteria;	//Anomalia batteria
            public bool SimScaduta;		//Sim scaduta
            public bool InvioComandoRf;		//Invio comando RF fallito
            public bool ProgramLoaded;		//Caricamento programa effettuato
            public bool LoadLog;		//Scaricamento log iniziato
            public bool InsForzato;		//Inserimento forzato
            public bool LogCancellato;		//log cancellato
            public bool EmulazioneTastiera;	//inserita emulazione tastiera
            public bool RemoteControl;	//controllo remoto da impianto
            /// <summary>
            /// Taken as a whole byte at offset 55, not split into flags.
            /// </summary>
            public byte ReadProgramStatus;	//Stato ciclo lettura programma
        }
    }
}
