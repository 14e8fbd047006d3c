/*
 * An abstract holder for a PGP passphrase, one public encryption key and a list of secret keys. It
 * has helpers that subclasses call to read these keys from key ring streams. GetPublicKey returns
 * the first encryption-capable public key found across the rings, and LoadSecretKeys fills
 * SecretKeys with every secret key in a bundle. The passphrase unlocks a secret key only when
 * GetPrivateKey or GetSigningPrivateKey is called. Pgp uses these methods to sign and decrypt.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Org.BouncyCastle.Bcpg.OpenPgp;

namespace Brinofen.Common.PGP
{
    public abstract class KeyStorage
    {
        public string PassPhrase { get; protected set; }

        public PgpPublicKey PublicKey { get; protected set; }
        public IList<PgpSecretKey> SecretKeys { get; protected set; }

        /// <summary>
        /// AllKeysValid reads SecretKeys.Count, so LoadSecretKeys must have run before it is used.
        /// </summary>
        public bool AllKeysValid { get { return (PublicKey != null && SecretKeys.Count > 0); } }
        public bool PublicKeyValid { get { return PublicKey != null; } }

        protected KeyStorage(string passPhrase)
        {
            PassPhrase = passPhrase;
        }

        protected PgpPublicKey GetPublicKey(Stream sourceStream)
        {
            PgpPublicKey key = null;

            // The decoder stream accepts both ASCII-armoured and binary key data.
            using (Stream @in = PgpUtilities.GetDecoderStream(sourceStream))
            {
                PgpPublicKeyRingBundle pgpRing = new PgpPublicKeyRingBundle(@in);

                foreach (PgpPublicKeyRing kRing in pgpRing.GetKeyRings().Cast<PgpPublicKeyRing>())
                {
                    key = kRing.GetPublicKeys().Cast<PgpPublicKey>().FirstOrDefault(k => k.IsEncryptionKey);
                    // The search stops at the first ring that has an encryption key, and null is
                    // returned if no ring has one.
                    if (key != null) return key;
                }
            }

            return key;
        }

        protected void LoadSecretKeys(Stream sourceStream)
        {
            if (SecretKeys == null) SecretKeys = new List<PgpSecretKey>();
            SecretKeys.Clear();

            using (Stream @in = PgpUtilities.GetDecoderStream(sourceStream))
            {
                PgpSecretKeyRingBundle pgpSec = new PgpSecretKeyRingBundle(@in);

                // Each pass builds a new list, so the end result holds every ring's keys in ring
                // order, replacing what was loaded before.
                foreach(PgpSecretKeyRing kRing in pgpSec.GetKeyRings().Cast<PgpSecretKeyRing>())
                    SecretKeys = SecretKeys.Concat(kRing.GetSecretKeys().Cast<PgpSecretKey>()).ToList();
            }
        }

        public PgpPrivateKey GetPrivateKey(long keyId)
        {
            // SingleOrDefault returns null when no key has this id, and throws if two secret keys
            // share it.
            PgpSecretKey secKey = SecretKeys.SingleOrDefault(sk => sk.KeyId == keyId);
            return (secKey != null ? secKey.ExtractPrivateKey(PassPhrase.ToCharArray()) : null);
        }

        public PgpSecretKey GetSigningSecretKey()
        {
            return SecretKeys.FirstOrDefault(pk => pk.IsSigningKey);
        }

        public PgpPrivateKey GetSigningPrivateKey()
        {
            // This requires at least one signing secret key, because GetSigningSecretKey returns
            // null when there is none.
            return GetSigningSecretKey().ExtractPrivateKey(PassPhrase.ToCharArray());
        }
    }
}
