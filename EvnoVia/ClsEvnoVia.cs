/*
 * Talks to a remote unit over UDP with a small text protocol. Requests and acknowledgements go out
 * on the OUT socket to RemoteAddrIP, and replies arrive on the IN socket, where ReceiveCallback
 * routes them by the current iStato. Connect opens the sockets and sends a presence probe; with
 * downloadAll, the probe reply triggers the parameter request, whose last frame triggers the
 * status request. Every request arms a 6-second one-shot timeout and stops the status timer, and
 * every handled reply stops the timeout and arms a 10-second one-shot status poll. Results reach
 * callers only through the events.
 */
using System;
using System.Text;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace EvnoVia
{
	public class ClsEvnoVia
	{
		/// <summary>
		/// Timeout timer: each request sender arms it as a 6-second one-shot, and each handled
		/// reply stops it with a due time of -1.
		/// </summary>
		private Timer timer;
		/// <summary>
		/// Status poll timer: armed as a 10-second one-shot after each handled reply or timeout,
		/// and stopped while a request is outstanding.
		/// </summary>
		private Timer timerStatus;
		/// <summary>
		/// Both sockets are bound locally to these same numbers, and outgoing packets are addressed
		/// to PortSocket_OUT on the remote.
		/// </summary>
		private const byte PortSocket_OUT=78;
		private const byte PortSocket_IN=79;
		private const byte LEN_PROG_CAMS_MAX_TO_SEND=100;
		/// <summary>
		/// Passed as the async state to BeginReceive. Because it is a struct, each callback works
		/// on an unboxed copy, so EndReceive writes the sender into that copy's EP and never into
		/// GlobalUDP_IN or GlobalUDP_OUT.
		/// </summary>
		private struct UdpState
		{
			public IPEndPoint EP;
			public UdpClient UDPClient;
		};

		public delegate void ConnectionOKEvent(IPAddress RemoteAddress);
		public event ConnectionOKEvent ConnectionOK;
		public delegate void ProgReceivedEvent();
		public event ProgReceivedEvent ProgReceived;
		public delegate void StatusReceivedEvent();
		public event StatusReceivedEvent StatusReceived;
		public delegate void LabelCamSentEvent();
		public event LabelCamSentEvent LabelCamSent;
		public delegate void CommandReceivedEvent(TipoCmdRecordia tipo,byte cmd);
		public event CommandReceivedEvent CommandReceived;
		public delegate void TimeoutReqEvent(StatoConnessione sc);
		public event TimeoutReqEvent OnTimeout;
		public delegate void OnErrorEvent(Exception ex,string owner);
		public event OnErrorEvent OnError;
		public delegate void OnMsgEvent(string msg);
		public event OnMsgEvent OnMsg;

		public enum StatoConnessione
		{
			StandBy=0, 
			WaitThereReq,
			WaitProgReq,
			WaitStatusReq,
			WaitThereReqToAll,
			WaitProgReqToAll,
			WaitStatusReqToAll,
			WaitProgSend
		}
		/// <summary>
		/// Defaults to StandBy (0). The public Req methods act only in StandBy, and ReceiveCallback
		/// picks the reply handler from this value.
		/// </summary>
		private StatoConnessione iStato;
		/// <summary>
		/// Broadcast means no unit has answered yet: ReceiveCallback then accepts packets from any
		/// sender, and the status poll refuses to run. sendThereResp replaces it with the address
		/// of the unit that answered.
		/// </summary>
		private IPAddress RemoteAddrIP = IPAddress.Parse ( "255.255.255.255" );
		private UdpState GlobalUDP_IN;
		private UdpState GlobalUDP_OUT;
		private DatiImpianto Dati_Impianto;
		private ParametriImpianto Parametri_Impianto;
		private byte[] bufferDati_Impianto;
		/// <summary>
		/// Reassembly buffer for parameter frames: each accepted frame is appended, and a frame at
		/// offset 0 restarts it.
		/// </summary>
		private byte[] bufferParametri_Impianto;
		
		/// <summary>
		/// A 408-byte label image served to the remote in chunks: 8 bytes of enable bits, then 25
		/// labels of 16 bytes each.
		/// </summary>
		private byte[] byteLabel_Telecamere;


		///<summary>
		///Ritorna la struttura DATI_IMPIANTO dell'impianto connesso
		///</summary>
		///<returns>restituisce struttura DATI_IMPIANTO</returns>
		public DatiImpianto DATI_IMPIANTO
		{
			get
			{
				return Dati_Impianto;
			}
			set
			{
				Dati_Impianto=value;
			}
		}

		///<summary>
		///Segnala l'avvenuta ricezione di una struttura DATI_IMPIANTO
		///</summary>
		///<returns>True se ricevuta, False se non ricevuta</returns>
		public bool DATI_IMPIANTO_received
		{
			get
			{
				return (Dati_Impianto.statusReceived);
			}
		}


		///<summary>
		///Ritorna la struttura PARAMETRI_IMPIANTO dell'impianto connesso
		///</summary>
		///<returns>restituisce struttura PARAMETRI_IMPIANTO</returns>
		public ParametriImpianto PARAMETRI_IMPIANTO
		{
			get
			{
				return Parametri_Impianto;

			}
			set
			{
				Parametri_Impianto=value;
			}
		}

		///<summary>
		///Segnala l'avvenuta ricezione di una struttura PARAMETRI_IMPIANTO
		///</summary>
		///<returns>True se ricevuta, False se non ricevuta</returns>
		public bool PARAMETRI_IMPIANTO_received
		{
			get
			{
				return (Parametri_Impianto.statusReceived);
			}
		}

		/// <summary>
		/// Connect calls this only while a socket's Client is null, which the constructor
		/// guarantees the first time.
		/// </summary>
		private void OpenSocket()
		{
			// Until sendLabelTelecamere runs, every byte of the label image is 255.
			byteLabel_Telecamere = new byte[408];
			for (int i=0;i<408;i++)
			{
				byteLabel_Telecamere[i]=255;
			}

			GlobalUDP_IN.UDPClient = new UdpClient();
			GlobalUDP_IN.EP = new IPEndPoint(RemoteAddrIP, PortSocket_IN);
			IPEndPoint localEndPoint_IN = new IPEndPoint(IPAddress.Any,PortSocket_IN);
			GlobalUDP_IN.UDPClient.Client.Bind(localEndPoint_IN);
			GlobalUDP_IN.UDPClient.EnableBroadcast=true;
			GlobalUDP_IN.UDPClient.MulticastLoopback=false;
			GlobalUDP_IN.UDPClient.BeginReceive ( ReceiveCallback, GlobalUDP_IN );

			GlobalUDP_OUT.UDPClient = new UdpClient();
			GlobalUDP_OUT.EP = new IPEndPoint(RemoteAddrIP, PortSocket_OUT);
			IPEndPoint localEndPoint_OUT = new IPEndPoint(IPAddress.Any,PortSocket_OUT);
			GlobalUDP_OUT.UDPClient.Client.Bind(localEndPoint_OUT);
			GlobalUDP_OUT.UDPClient.EnableBroadcast=true;
			GlobalUDP_OUT.UDPClient.MulticastLoopback=false;
			// The OUT socket also keeps a receive loop, but ReceiveCallback_OUT discards what it
			// reads.
			GlobalUDP_OUT.UDPClient.BeginReceive ( ReceiveCallback_OUT, GlobalUDP_OUT );
			// Recreates the decoded structures that Dispose sets to null.
			if (Dati_Impianto == null) Dati_Impianto=new DatiImpianto();
			if (Parametri_Impianto == null) Parametri_Impianto= new ParametriImpianto();
			// A due time of -1 stops a timer, so neither timer fires until a request or a reply
			// arms it.
			timer.Change(-1,6000);
			timerStatus.Change(-1,10000);
		}


///<summary>
///Ritorna la classe per la gestione e decodifica delle strutture di Recordia
///</summary>

		public ClsEvnoVia()
		{
			// A timer created with only a callback does not fire until Change is called. Setting
			// Client to null marks both sockets as not opened, which is the condition Connect
			// checks.
			try
			{
				this.timer = new Timer(timer_OnTimer); 
				this.timerStatus = new Timer(timerStatus_OnTimer); 
				GlobalUDP_IN.UDPClient = new UdpClient();
				GlobalUDP_OUT.UDPClient = new UdpClient();
				GlobalUDP_IN.UDPClient.Client=null;
				GlobalUDP_OUT.UDPClient.Client=null;
				Dati_Impianto=new DatiImpianto();
				Parametri_Impianto=new ParametriImpianto();
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"ClsEvnoVia");
			}
		}


		/// <summary>
		/// Returns false for any other text, so the StandBy dispatch can try the next handler.
		/// </summary>
		private bool sendThereResp(IPAddress EPAddress,byte[] ReceiveString)
		{
			try
			{
				// A packet shorter than 17 bytes makes Substring throw; the catch reports it
				// through OnError, and the method returns false.
				if (Encoding.ASCII.GetString(ReceiveString).Substring(0,17)== "Recordia: ThereOK")
				{
					// The replying unit becomes the remote, so after a broadcast probe, packets
					// from other senders are filtered out.
					RemoteAddrIP=EPAddress;
					byte[] s;
					s = Encoding.ASCII.GetBytes("Recordia>>ThereOK");
					GlobalUDP_OUT.UDPClient.Send(s,s.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
					timer.Change(-1,6000);
					timerStatus.Change(10000,-1);
					if ( ConnectionOK != null )
					{
						ConnectionOK ( RemoteAddrIP );
					}
					// iStato is set before the next request goes out, so its reply is routed to
					// SendProgResp.
					if (iStato == StatoConnessione.WaitThereReqToAll)
					{
						Thread.Sleep(1);
						iStato = StatoConnessione.WaitProgReqToAll;
						this.sendReqProgRecordia();
					}
					else
					{
						iStato = StatoConnessione.StandBy;
					}
					return true;
				}
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"sendThereResp");
			}
			return false;
		}

		/// <summary>
		/// Each parameter frame has a 13-character prefix, a byte offset, ':', the frame length,
		/// '\n', a marker field, '\n', then the payload. Example: the prefix, then "0:8\nE\n", then
		/// 8 bytes gives i=14, frame=0, j=16 and dim_frame=8. The second '\n' sits at 18, the
		/// payload occupies bytes 19 to 26, and the 'E' marks the last frame.
		/// </summary>
		private bool SendProgResp(byte[] ReceiveString)
		{
			try
			{
				if (ReceiveString.Length < 27)return false;
				// Only the first 27 characters are searched, so the whole header, including both
				// '\n', must fit within them.
				string st=Encoding.ASCII.GetString(ReceiveString).Substring(0,27);
				if (st.Substring(0,13)=="Recordia Prog")
				{
					short i=(short)st.IndexOf(':',13);
					short frame=0;
					try {frame=Int16.Parse(st.Substring(13,i-13));}
					catch(Exception){return false;}
					i++;
					short j=(short)st.IndexOf('\n',i);
					short dim_frame=0;
					try {dim_frame=Int16.Parse(st.Substring(i,j-i));}
					catch(Exception){return false;}
					j=(short)st.IndexOf('\n',j+1);
					// j below 1 means the second '\n' was not found inside the header.
					if (j < 1 || frame < 0 || dim_frame < 0) return false;
					// Frames must arrive in order: a non-zero offset is accepted only if it equals
					// the number of bytes already collected. With 8 bytes held, the next frame
					// must carry offset 8.
					if (frame != 0 && (bufferParametri_Impianto == null || frame != bufferParametri_Impianto.Length)) return false;
					// In the example, 19 + 8 = 27, which fits a 27-byte packet.
					if (j + 1 + dim_frame > ReceiveString.Length) return false;

					byte[] ss;
					ss = Encoding.ASCII.GetBytes("Recordia>>ProgOK");
					GlobalUDP_OUT.UDPClient.Send(ss,ss.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
					if (frame==0)
						bufferParametri_Impianto=new byte[dim_frame];
					else
						Array.Resize(ref bufferParametri_Impianto,bufferParametri_Impianto.Length+dim_frame);
					// Byte k - frame of the payload goes to buffer position k, so offset 8 with
					// length 5 fills positions 8 to 12.
					for(short k=frame;k<frame+dim_frame;k++)
					{
						bufferParametri_Impianto[k]=ReceiveString[j+1+k-frame];
					}
					timer.Change(-1,6000);
					timerStatus.Change(10000,-1);
					// Decoding and the state change happen only on the last-frame marker, and only
					// when ProgReceived has a handler. Otherwise iStato is left as it was.
					if (st.Substring(j-1,1)== "E" && ProgReceived!=null)
					{
						Parametri_Impianto.Deserialize(bufferParametri_Impianto);
						ProgReceived();
						if (iStato==StatoConnessione.WaitProgReqToAll)
						{
							Thread.Sleep(1);
							iStato=StatoConnessione.WaitStatusReqToAll;
							this.sendReqStatusRecordia();
						}
						else
						{
							iStato = StatoConnessione.StandBy;
						}
					}
					return true;
				}
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"SendProgResp");
			}
			return false;
		}

		/// <summary>
		/// Status arrives in one packet: a 16-character prefix, the payload length, '\n', then the
		/// payload. Example: the prefix plus "6\n" and 6 bytes is 24 bytes, giving j=17, dim_dati=6
		/// and a payload in bytes 18 to 23.
		/// </summary>
		private bool SendStatusResp(byte[] ReceiveString)
		{
			try
			{
				if (ReceiveString.Length < 23)return false;
				string st=Encoding.ASCII.GetString(ReceiveString).Substring(0,23);
				if (st.Substring(0,16)=="Recordia Status:")
				{
					short j=(short)st.IndexOf('\n',16);
					short dim_dati=0;
					// A missing '\n' gives j = -1, Substring throws, and the method returns false
					// without raising OnError.
					try {dim_dati=Int16.Parse(st.Substring(16,j-16));}
					catch(Exception){return false;}
					if (dim_dati < 0 || j + 1 + dim_dati > ReceiveString.Length) return false;

					byte[] ss;
					ss = Encoding.ASCII.GetBytes("Recordia>>StatusOK");
					GlobalUDP_OUT.UDPClient.Send(ss,ss.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
					// A status reply always ends the exchange, whatever state was waiting.
					iStato = StatoConnessione.StandBy;
					bufferDati_Impianto=new byte[dim_dati];
					for(short k=0;k<dim_dati;k++)
					{
						bufferDati_Impianto[k]=ReceiveString[j+1+k];
					}
					if (StatusReceived!=null)
					{
						// The bytes are decoded and StatusReceived is raised only when a handler
						// exists and Equals reports a difference.
						if (!Dati_Impianto.Equals(bufferDati_Impianto))
						{
							Dati_Impianto.Deserialize(bufferDati_Impianto);
							StatusReceived();
						}
						else
						{
							if (OnMsg != null) OnMsg ( "-> Lo stato impianto NON è cambiato." );
						}
					}
					timer.Change(-1,6000);
					timerStatus.Change(10000,-1);
					return true;
				}
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"SendStatusResp");
			}
			return false;
		}

		/// <summary>
		/// The remote pulls the label image one chunk at a time, sending a byte address after a
		/// 17-character prefix. Each reply carries the chunk at that address, and an address at or
		/// past 408 ends the transfer.
		/// </summary>
		private bool SendProgCams(byte[] ReceiveString)
		{
			try
			{
				if (ReceiveString.Length < 19)return false;
				string st=Encoding.ASCII.GetString(ReceiveString);
				
				if (st.Substring(0,17)=="Recordia NewProg:")
				{
					short j=(short)st.IndexOf('\n',17);

					short addr=0;
					try {addr=Int16.Parse(st.Substring(17,j-17));}
					catch(Exception){addr=0;}

					short Len_Prog_Cams_To_Send = LEN_PROG_CAMS_MAX_TO_SEND;

					if (addr >= byteLabel_Telecamere.Length)
					{
						// Tutti i frame sono stati inviati
						byte[] ss = Encoding.ASCII.GetBytes("Recordia>>NewProg-OK\n");
						GlobalUDP_OUT.UDPClient.Send(ss,ss.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
						iStato = StatoConnessione.StandBy;
						// The end of the image is the only point where LabelCamSent is raised.
						LabelCamSent();
					}
					else
					{
						// The last chunk is trimmed: addr 400 gives 408 - 400 = 8 bytes instead of
						// 100.
						if ((addr + Len_Prog_Cams_To_Send) > byteLabel_Telecamere.Length) Len_Prog_Cams_To_Send = (short)(byteLabel_Telecamere.Length - addr);

						byte[] ss = Encoding.ASCII.GetBytes(String.Format("Recordia>>NewProg-{0}:{1}\n",addr.ToString("0000"),Len_Prog_Cams_To_Send.ToString("0000")));
						Array.Resize(ref ss,ss.Length+Len_Prog_Cams_To_Send);
						
						// The header is 28 characters when both numbers fit in four digits, which
						// is why the payload starts at offset 28. For addr 400 the header ends in
						// "0400:0008\n", and the packet is 36 bytes long.
						Array.Copy(byteLabel_Telecamere,addr,ss,28,Len_Prog_Cams_To_Send);
					
						GlobalUDP_OUT.UDPClient.Send(ss,ss.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
						// Later chunk requests reach this method through the StandBy dispatch.
						iStato=StatoConnessione.StandBy;
					}
					timer.Change(-1,6000);
					timerStatus.Change(10000,-1);
					return true;
				}
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"SendStatusResp");
			}
			return false;
		}


		private bool SendCommandResp(byte[] ReceiveString)
		{
			try
			{
				if (ReceiveString.Length < 14)return false;
				string st=Encoding.ASCII.GetString(ReceiveString).Substring(0,14);
				if (st.Substring(0,13)=="Recordia Cmd:")
				{
					byte cmd=Encoding.ASCII.GetBytes(st.Substring(13,1))[0];
					// One character holds both values: 'A' (65) gives tipo 2 and cmd 1, and '!'
					// (33) gives tipo 1 and cmd 1.
					byte tipo=(byte)(cmd/32);
					cmd=(byte)(cmd&0x1F);
					byte[] ss = Encoding.ASCII.GetBytes("Recordia>>CmdOK");
					// The acknowledgement goes out before CommandReceived runs, so the time a
					// handler takes does not delay it.
					GlobalUDP_OUT.UDPClient.Send(ss,ss.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
					iStato = StatoConnessione.StandBy;
					CommandReceived((TipoCmdRecordia)tipo,cmd);
					timer.Change(-1,6000);
					timerStatus.Change(10000,-1);
					return true;
				}
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"SendStatusResp");
			}
			return false;
		}



		private void ReceiveCallback_OUT(IAsyncResult ar)
		{
			UdpState LUDP = (UdpState)(ar.AsyncState);

			// A null Client ends the receive loop without restarting it.
			if (LUDP.UDPClient.Client != null)
			{
				try
				{
					byte[] receiveBytes = LUDP.UDPClient.EndReceive ( ar, ref LUDP.EP );
					LUDP.UDPClient.BeginReceive ( ReceiveCallback_OUT, LUDP );
				}
				catch(Exception ex)
				{
					if (OnError!=null) OnError(ex,"ReceiveCallback_OUT");
				}
			}
		}

		private void ReceiveCallback(IAsyncResult ar)
		{
			UdpState LUDP = (UdpState)(ar.AsyncState);

			if (LUDP.UDPClient.Client != null)
			{
				try
				{
					byte[] receiveBytes = LUDP.UDPClient.EndReceive ( ar, ref LUDP.EP );
					try
					{
						switch (iStato)
						{
							case StatoConnessione.WaitThereReq:
							case StatoConnessione.WaitThereReqToAll:
								// Each case accepts a packet only from the current remote, or from
								// any sender while RemoteAddrIP is still broadcast.
								if (LUDP.EP.Address.Equals(RemoteAddrIP)
								||	RemoteAddrIP.Equals(IPAddress.Broadcast))
									sendThereResp(LUDP.EP.Address,receiveBytes);
								break;
							case StatoConnessione.WaitProgReq:
							case StatoConnessione.WaitProgReqToAll:
								if (LUDP.EP.Address.Equals(RemoteAddrIP)
								||	RemoteAddrIP.Equals(IPAddress.Broadcast))
									this.SendProgResp(receiveBytes);
								break;
							case StatoConnessione.WaitStatusReq:
							case StatoConnessione.WaitStatusReqToAll:
								if (LUDP.EP.Address.Equals(RemoteAddrIP)
								||	RemoteAddrIP.Equals(IPAddress.Broadcast))
									this.SendStatusResp(receiveBytes);
								break;
							case StatoConnessione.WaitProgSend:
								if (LUDP.EP.Address.Equals(RemoteAddrIP)
								||	RemoteAddrIP.Equals(IPAddress.Broadcast))
									this.SendProgCams(receiveBytes);
								break;
							// Handlers are tried in order until one recognises its prefix.
							// Commands are handled only in this state, and label requests only
							// here and in WaitProgSend.
							case StatoConnessione.StandBy:
								if (LUDP.EP.Address.Equals(RemoteAddrIP)
								||	RemoteAddrIP.Equals(IPAddress.Broadcast))
								{
									if ( !this.SendProgCams(receiveBytes) )
										if ( !this.SendCommandResp(receiveBytes) )
											if ( !this.sendThereResp(LUDP.EP.Address,receiveBytes) )
												if ( !this.SendProgResp(receiveBytes) )
													this.SendStatusResp(receiveBytes);
								}
								break;
						}
					}
					catch (Exception ex)
					{
						if (OnError!=null) OnError(ex,"ReceiveCallback");
					}
					// The next read starts after routing. The inner catch keeps a failing handler
					// from ending the loop.
					LUDP.UDPClient.BeginReceive ( ReceiveCallback, LUDP );
				}
				catch(Exception ex)
				{
					if (OnError!=null) OnError(ex,"ReceiveCallback");
				}
			}
		}

		/// <summary>
		/// Fires when no reply has arrived within 6 seconds of a request.
		/// </summary>
		private void timer_OnTimer(object state) 
		{ 
			try
			{
				timer.Change(-1,6000);
				timerStatus.Change(10000,-1);
				// Handlers see the state that timed out; the reset to StandBy comes afterwards.
				if (OnTimeout!=null) OnTimeout(iStato);
				iStato = StatoConnessione.StandBy;
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"timer_OnTimer");
			}
		} 

		/// <summary>
		/// Reply handlers rearm this timer, so each status reply leads to another poll about 10
		/// seconds later.
		/// </summary>
		private void timerStatus_OnTimer(object state) 
		{ 
			try
			{
				if (RemoteAddrIP.Equals(IPAddress.Broadcast))
				{
					if (OnMsg!=null) OnMsg("-> Impossibile generare l'evento richiesta nuovo stato:eseguire la connessione.");
					return;
				}
				else
				{
					if (OnMsg!=null) OnMsg("-> Generato evento richiesta nuovo stato.");
					// ReqStatusRecordia sends nothing outside StandBy, and in that case this timer
					// stays stopped until a reply or a timeout rearms it.
					this.ReqStatusRecordia();
				}
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"timerStatus_OnTimer");
			}
		}


		private void sendReqThereRecordia()
		{
			try
			{
				byte[] s;
				s = Encoding.ASCII.GetBytes("Recordia>>There Is?");
				GlobalUDP_OUT.UDPClient.Send(s,s.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
				timer.Change(6000,-1);
				timerStatus.Change(-1,10000);
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"sendReqThereRecordia");
			}
		}

		/// <summary>
		/// OpenSocket runs outside the try, so a bind failure reaches the caller instead of
		/// OnError.
		/// </summary>
		public void Connect(IPAddress RemoteAddress,bool downloadAll)
		{
			if (GlobalUDP_IN.UDPClient.Client==null
			||	GlobalUDP_OUT.UDPClient.Client==null)
				OpenSocket();
			try
			{
				RemoteAddrIP = RemoteAddress;
				// The ToAll states make the presence reply chain into the parameter request and
				// then the status request.
				if (downloadAll)
					iStato = StatoConnessione.WaitThereReqToAll;
				else
					iStato = StatoConnessione.WaitThereReq;
				this.sendReqThereRecordia();
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"Connect");
			}
		}


		public void ReqThereRecordia()
		{
			if (GlobalUDP_IN.UDPClient.Client != null && GlobalUDP_OUT.UDPClient.Client != null)
			{
				try
				{
					if ( iStato==StatoConnessione.StandBy)
					{
						// Resetting the remote to broadcast lets whichever unit answers first
						// become the new remote.
						RemoteAddrIP = IPAddress.Parse ( "255.255.255.255" );
						iStato = StatoConnessione.WaitThereReq;
						this.sendReqThereRecordia();
					}
				}
				catch(Exception ex)
				{
					if (OnError!=null) OnError(ex,"ReqThereRecordia");
				}
			}
			else
			{
				if ( OnMsg != null )
				{
					OnMsg ( "Il client non esiste: eseguire la connessione" );
				}
			}
		}

		private void sendReqProgRecordia()
		{
			if (GlobalUDP_IN.UDPClient.Client != null && GlobalUDP_OUT.UDPClient.Client != null)
			{
				try
				{
					byte[] s;
					s = Encoding.ASCII.GetBytes("Recordia>>ReqProg?");
					GlobalUDP_OUT.UDPClient.Send(s,s.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
					timer.Change(6000,-1);
					timerStatus.Change(-1,10000);
				}
				catch(Exception ex)
				{
					if (OnError!=null) OnError(ex,"sendReqProgRecordia");
				}
			}
			else
			{
				if ( OnMsg != null )
				{
					OnMsg ( "Il client non esiste: eseguire la connessione" );
				}
			}
		}

		public void ReqProgRecordia()
		{
			if (GlobalUDP_IN.UDPClient.Client != null && GlobalUDP_OUT.UDPClient.Client != null)
			{
				try
				{
					// Outside StandBy the call does nothing.
					if ( iStato==StatoConnessione.StandBy)
					{
						iStato=StatoConnessione.WaitProgReq;
						this.sendReqProgRecordia();
					}
				}
				catch(Exception ex)
				{
					if (OnError!=null) OnError(ex,"ReqProgRecordia");
				}
			}
			else
			{
				if ( OnMsg != null )
				{
					OnMsg ( "Il client non esiste: eseguire la connessione" );
				}
			}
		}

		private void sendReqStatusRecordia()
		{
			try
			{
				byte[] s;
				s = Encoding.ASCII.GetBytes("Recordia>>ReqStatus?");
				GlobalUDP_OUT.UDPClient.Send(s,s.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
				timer.Change(6000,-1);
				timerStatus.Change(-1,10000);
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"sendReqStatusRecordia");
			}
		}

		public void ReqStatusRecordia()
		{
			if (GlobalUDP_IN.UDPClient.Client != null && GlobalUDP_OUT.UDPClient.Client != null)
			{
				try
				{
					if ( iStato==StatoConnessione.StandBy)
					{
						iStato = StatoConnessione.WaitStatusReq;
						this.sendReqStatusRecordia();
					}
				}
				catch(Exception ex)
				{
					if (OnError!=null) OnError(ex,"ReqStatusRecordia");
				}
			}
			else
			{
				if ( OnMsg != null )
				{
					OnMsg ( "Il client non esiste: eseguire la connessione" );
				}
			}
		}


		
		/// <summary>
		/// After this announcement the remote requests the label image, and SendProgCams answers
		/// each request.
		/// </summary>
		private void sendProgRecordia()
		{
			try
			{
				byte[] s;
				s = Encoding.ASCII.GetBytes("Recordia>>NewProgNow");
				GlobalUDP_OUT.UDPClient.Send(s,s.Length,new IPEndPoint(RemoteAddrIP,PortSocket_OUT));
				 timer.Change(6000,-1);
				timerStatus.Change(-1,10000);
			}
			catch(Exception ex)
			{
				if (OnError!=null) OnError(ex,"sendReqStatusRecordia");
			}
		}

		///<summary>
		///Funzione per l'invio delle label delle camere alla Recordia
		///</summary>
		///<param name="labelCams">array di stringhe contenenti le label</param>
		///<param name="enableCams">array di booleani che indicano se l'i-esima telecamera è abilitata</param>
		public void sendLabelTelecamere(string[] labelCams,bool[] enableCams)
		{
			if (GlobalUDP_IN.UDPClient.Client != null && GlobalUDP_OUT.UDPClient.Client != null)
			{
				try
				{
					byteLabel_Telecamere = new byte[408];
					int i;
					for (i=0;i<8;i++)
					{
						byteLabel_Telecamere[i]=0;
					}
					// Unused label positions stay 255, while the enable bytes 0 to 7 start at 0.
					for (i=8;i<408;i++)
					{
						byteLabel_Telecamere[i]=255;
					}
					for (i=0;i<25;i++)
					{
						if (enableCams[i])
						{
							// Camera i sets bit i % 8 of byte i / 8: camera 10 sets bit 2 of byte
							// 1, adding 4. With 25 cameras only bytes 0 to 3 are used.
							byte j=(byte)(i/8);
							byte k=(byte)(i%8);
							byteLabel_Telecamere[j]|=(byte)Math.Pow(2,k);
						}
						// Labels are cut to 16 characters. Camera i's label starts at byte 8 + 16
						// * i, so camera 10 starts at byte 168.
						for (int j=0;j<Math.Min(labelCams[i].Length,16);j++)
						{
							byteLabel_Telecamere[i*16+j+8]=Encoding.ASCII.GetBytes(labelCams[i].Substring(j,1))[0];
						}
					}
					// The state is set before the announcement, so label requests from the remote
					// are routed to SendProgCams.
					iStato = StatoConnessione.WaitProgSend;
					this.sendProgRecordia();
				}
				catch(Exception ex)
				{
					if (OnError!=null) OnError(ex,"sendLabelTelecamere");
				}
			}
			else
			{
				if ( OnMsg != null )
				{
					OnMsg ( "Il client non esiste: eseguire la connessione" );
				}
			}
		}

		
		/// <summary>
		/// The decoded structures are set to null even when the sockets were never opened.
		/// </summary>
		public void Dispose () 
		{
			if (GlobalUDP_IN.UDPClient.Client != null
			&& GlobalUDP_OUT.UDPClient.Client != null)
			{
				byteLabel_Telecamere = new byte[408];
				for (int i=0;i<408;i++)
				{
					byteLabel_Telecamere[i]=255;
				}
				GlobalUDP_IN.UDPClient.Close();
				GlobalUDP_OUT.UDPClient.Close();
				timer.Change(-1,6000);
				timerStatus.Change(-1,10000);
				iStato = StatoConnessione.StandBy;
				RemoteAddrIP = IPAddress.Parse ( "255.255.255.255" );
			}
			else
			{
				if ( OnMsg != null )
				{
					OnMsg ( "Il client non esiste: eseguire la connessione" );
				}
			}
			Dati_Impianto=null;
			Parametri_Impianto=null;
		}

		///<summary>
		///Ritorna il buffer dell'ultimo stato impianto ricevuto
		///</summary>
		///<returns>Buffer Binario ultimo stato impianto ricevuto</returns>
		public byte[] Serialize_Dati_Impianto()
		{
			return this.DATI_IMPIANTO.Serialize();
		}


		///<summary>
		///Ritorna il buffer dell'ultimo parametri impianto ricevuto
		///</summary>
		///<returns>Buffer Binario ultimi parametri impianto ricevuto</returns>
		public byte[] Serialize_ParametriImpianto()
		{
			return this.PARAMETRI_IMPIANTO.Serialize();
		}

		///<summary>
		///Funzione per la decodifica del buffer di uno stato impianto
		///</summary>
		///<param name="bufferDatiImpianto">Buffer binario dello stato impianto</param>
		public void Deserialize_Dati_Impianto(byte[] bufferDatiImpianto)
		{
			// Applies the same rule as SendStatusResp to a buffer supplied by the caller.
			if (StatusReceived!=null)
			{
				if (!Dati_Impianto.Equals(bufferDatiImpianto))
				{
					Dati_Impianto.Deserialize(bufferDatiImpianto);
					StatusReceived();
					return;
				}
				else if (OnMsg != null) OnMsg ( "-> Lo stato impianto NON è cambiato." );
			}
		}

		///<summary>
		///Funzione per la decodifica del buffer di un parametri impianto
		///</summary>
		///<param name="bufferParametriImpianto">Buffer binario dei parametri impianto</param>
		public void Deserialize_ParametriImpianto(byte[] bufferParametriImpianto)
		{
			// Unlike the status path there is no comparison: with a handler attached, the buffer
			// is always decoded and ProgReceived is raised.
			if (ProgReceived!=null)
			{
				Parametri_Impianto.Deserialize(bufferParametriImpianto);
				ProgReceived();
			}
		}

		public enum TipoLiveRecodia
		{
			Nessuna = 1,
			MonitorX1,
			MonitorX4,
			MonitorX6,
			MonitorX9,
			MonitorX16,
			MonitorX25,
			Ciclica,
			PlayBack,
			Menu,
			Return,
			OK,
			Indietro,
			Sopra,
			Sotto,
			Dietro,
			Avanti,
			IndietroPlayback,
			AvantiPlayback,
			BackFramePlayback,
			RewindPlayback,
			PausePlayBack,
			PlayPlayBack,
			StopPlayBack,
			ForwardPlayBack,
			NextFramePlayBack
		};

		/// <summary>
		/// Matches the type value that SendCommandResp computes by dividing the command byte by 32.
		/// </summary>
		public enum TipoCmdRecordia
		{
			Rapido = 0,
			Live,
			PlayBack
		};

	}
}
