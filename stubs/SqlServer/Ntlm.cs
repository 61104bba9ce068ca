// Windows sign-in stand-in: answers an NTLM NEGOTIATE (raw or inside SPNEGO) with a CHALLENGE; any AUTHENTICATE is accepted.
using System.Text;

namespace SqlServerStandIn;

static class Ntlm
{
    /// <summary>
    /// The challenge reports this fixed name as both NetBIOS and DNS domain, whatever domain the
    /// machine is in, where a Windows server reports its own domain.
    /// </summary>
    const string Domain = "FENVOTIA";
    static readonly byte[] NtlmOid = { 0x06, 0x0A, 0x2B, 0x06, 0x01, 0x04, 0x01, 0x82, 0x37, 0x02, 0x02, 0x0A };

    /// <summary>The reply token for a client's first SSPI token.</summary>
    public static byte[] Challenge(byte[] clientToken)
    {
        int at = IndexOf(clientToken, Encoding.ASCII.GetBytes("NTLMSSP\0"));
        uint flags = at >= 0 && clientToken.Length >= at + 16 ? BitConverter.ToUInt32(clientToken, at + 12) : 0xE2088297;
        var ch = ChallengeMessage(flags);
        if (at == 0) return ch;
        // SPNEGO NegTokenResp: negState accept-incomplete, supportedMech NTLM, responseToken
        var seq = Concat(Tlv(0xA0, new byte[] { 0x0A, 0x01, 0x01 }), Tlv(0xA1, NtlmOid), Tlv(0xA2, Tlv(0x04, ch)));
        return Tlv(0xA1, Tlv(0x30, seq));
    }

    static byte[] ChallengeMessage(uint clientFlags)
    {
        uint flags = (clientFlags & ~0x2u) | 0x00800000 | 0x00010000 | 0x1;
        string host = Environment.MachineName.ToUpperInvariant();
        var ti = new MemoryStream();
        void Av(int id, byte[] v) { ti.Write(BitConverter.GetBytes((ushort)id)); ti.Write(BitConverter.GetBytes((ushort)v.Length)); ti.Write(v); }
        Av(2, Encoding.Unicode.GetBytes(Domain)); Av(1, Encoding.Unicode.GetBytes(host));
        Av(4, Encoding.Unicode.GetBytes(Domain.ToLowerInvariant())); Av(3, Encoding.Unicode.GetBytes(host.ToLowerInvariant()));
        Av(7, BitConverter.GetBytes(DateTime.UtcNow.ToFileTimeUtc())); Av(0, Array.Empty<byte>());
        var target = Encoding.Unicode.GetBytes(Domain); var info = ti.ToArray();
        var m = new MemoryStream(); var w = new BinaryWriter(m);
        w.Write(Encoding.ASCII.GetBytes("NTLMSSP\0")); w.Write(2);
        int off = 56;
        w.Write((ushort)target.Length); w.Write((ushort)target.Length); w.Write(off);
        w.Write(flags);
        var rnd = new byte[8]; Random.Shared.NextBytes(rnd); w.Write(rnd);
        w.Write(new byte[8]);
        w.Write((ushort)info.Length); w.Write((ushort)info.Length); w.Write(off + target.Length);
        w.Write(new byte[] { 10, 0, 0x61, 0x4A, 0, 0, 0, 15 });
        w.Write(target); w.Write(info);
        return m.ToArray();
    }

    static byte[] Tlv(byte tag, byte[] v)
    {
        var m = new MemoryStream(); m.WriteByte(tag);
        if (v.Length < 0x80) m.WriteByte((byte)v.Length);
        else if (v.Length < 0x100) { m.WriteByte(0x81); m.WriteByte((byte)v.Length); }
        else { m.WriteByte(0x82); m.WriteByte((byte)(v.Length >> 8)); m.WriteByte((byte)v.Length); }
        m.Write(v); return m.ToArray();
    }
    static byte[] Concat(params byte[][] parts) => parts.SelectMany(p => p).ToArray();
    static int IndexOf(byte[] h, byte[] n)
    {
        for (int i = 0; i + n.Length <= h.Length; i++) if (h.AsSpan(i, n.Length).SequenceEqual(n)) return i;
        return -1;
    }
}
