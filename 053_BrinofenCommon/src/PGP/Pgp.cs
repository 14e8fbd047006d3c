/*
 * Encrypts, compresses and signs files in OpenPGP format, and reverses the process, using the
 * KeyStorage given at construction for the signing key and for private decryption keys. Encryption
 * nests streams from the outside in: optional ASCII armour, AES-256 encryption to the recipient's
 * public key, ZIP compression, then a one-pass signature header, the literal data, and the
 * signature. Decryption expects the same layout. It picks an encrypted packet whose key id has a
 * private key in storage, unpacks the compressed data, and verifies the one-pass signature against
 * a sender key when one is given. Then it checks the integrity packet.
 */
using System;
using System.Linq;
using System.Security.Cryptography;
using System.IO;
using Org.BouncyCastle.Bcpg;
using Org.BouncyCastle.Bcpg.OpenPgp;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.Utilities.IO;

namespace Brinofen.Common.PGP
{
    public class Pgp
    {
        private readonly KeyStorage keyStorage;

        /// <summary>
        /// 0x10000 is 65,536 bytes, used both for the copy buffers and for the encryption packet
        /// buffer.
        /// </summary>
        private const int BufferSize = 0x10000;

        internal Pgp()
        { }

        internal Pgp(KeyStorage keyStorage)
            : this()
        {
            this.keyStorage = keyStorage;
        }

        public void EncryptAndSign(string outputFilePath, string inputFile, PgpPublicKey recipientKey, bool asciiArmour = true)
        {
            // The output is written to outputFilePath under the input's file name plus ".asc" or
            // ".gpg", so report.csv becomes report.csv.asc.
            var outputFile = Path.Combine(outputFilePath, Path.GetFileName(inputFile) + (asciiArmour ? ".asc" : ".gpg"));

            // Create truncates an existing file, so none of its old bytes remain after the new
            // content.
            using (var outputFileStream = File.Create(outputFile))
            {
                EncryptAndSign(outputFileStream, new FileInfo(inputFile), recipientKey, asciiArmour);
            }
        }

        public void EncryptAndSign(Stream output, FileInfo input, PgpPublicKey recipientKey, bool asciiArmour)
        {
            // The armour wrapper is closed explicitly after the using blocks, which writes its
            // trailing armour footer.
            if (asciiArmour) output = new ArmoredOutputStream(output);

            // The nested usings close the streams from the inside out (literal, then compressed,
            // then encrypted), so each packet is finished before the one that contains it.
            using (Stream encryptedOut = OpenEncryptedStream(output, recipientKey))
            {
                using (Stream compressedOut = OpenCompressionStream(encryptedOut))
                {
                    // The generator is created once compression is open, so its one-pass header
                    // goes inside the compressed data and ahead of the literal packet.
                    PgpSignatureGenerator sigGen = GetSignatureGenerator(compressedOut);

                    using (Stream literalOut = OpenLiteralStream(compressedOut, input))
                    {
                        using (FileStream inputFile = input.OpenRead())
                        {
                            int ch = 0;
                            byte[] buff = new byte[BufferSize];
                            while ((ch = inputFile.Read(buff, 0, buff.Length)) > 0)
                            {
                                literalOut.Write(buff, 0, ch);
                                // The signature is computed over the same bytes that are written
                                // to the literal packet.
                                sigGen.Update(buff, 0, ch);
                            }

                            // The signature packet follows the literal data inside the compressed
                            // stream, which is where DecryptAndVerify looks for it.
                            sigGen.Generate().Encode(compressedOut);
                        }
                    }
                }
            }

            if (asciiArmour) output.Close();
        }

        private Stream OpenEncryptedStream(Stream output, PgpPublicKey recipientPublicKey)
        {
            // A random AES-256 session key encrypts the data, and AddMethod encrypts that session
            // key to the recipient's public key.
            PgpEncryptedDataGenerator encGen = new PgpEncryptedDataGenerator(SymmetricKeyAlgorithmTag.Aes256,new SecureRandom());
            encGen.AddMethod(recipientPublicKey);
            // Passing a buffer makes the generator write partial-length packets, so the total size
            // does not need to be known in advance.
            return encGen.Open(output, new byte[BufferSize]);
        }

        private Stream OpenCompressionStream(Stream output)
        {
            PgpCompressedDataGenerator compGen = new PgpCompressedDataGenerator(CompressionAlgorithmTag.Zip);
            return compGen.Open(output);
        }

        private Stream OpenLiteralStream(Stream output,FileInfo input)
        {
            PgpLiteralDataGenerator lGen = new PgpLiteralDataGenerator();
            return lGen.Open(output, PgpLiteralData.Binary, input);
        }

        private PgpSignatureGenerator GetSignatureGenerator(Stream output)
        {
            PgpSecretKey secretKey = keyStorage.GetSigningSecretKey();
            PublicKeyAlgorithmTag pkAlg = secretKey.PublicKey.Algorithm;
            // DSA keys are paired with SHA-256, and every other algorithm is paired with SHA-1.
            HashAlgorithmTag hashAlg = (pkAlg == PublicKeyAlgorithmTag.Dsa ? HashAlgorithmTag.Sha256 : HashAlgorithmTag.Sha1);

            PgpSignatureGenerator sigGen = new PgpSignatureGenerator(pkAlg, hashAlg);
            sigGen.InitSign(PgpSignature.BinaryDocument, keyStorage.GetSigningPrivateKey());

            // The break means only the first user id is put into the hashed subpackets.
            foreach (String userId in secretKey.PublicKey.GetUserIds())
            {
                PgpSignatureSubpacketGenerator spGen = new PgpSignatureSubpacketGenerator();

                spGen.SetSignerUserId(false, userId);
                sigGen.SetHashedSubpackets(spGen.Generate());
                break;
            }

            // The one-pass header is written before the literal data, so a reader can hash the
            // data as it streams and check the signature at the end.
            sigGen.GenerateOnePassVersion(false).Encode(output);
            return sigGen;
        }

        public void DecryptAndVerify(string inputFile, string outputFilePath, PgpPublicKey senderPublicKey = null)
        {
            using (var inputFileStream = File.OpenRead(inputFile))
            {
                // Only the last extension is removed, so report.csv.asc becomes report.csv.
                var outputFile = Path.Combine(outputFilePath, Path.GetFileNameWithoutExtension(inputFile));

                using (var outputFileStream = File.Create(outputFile))
                {
                    DecryptAndVerify(inputFileStream, outputFileStream, senderPublicKey);
                }
            }
        }

        public void DecryptAndVerify(Stream input, Stream output, PgpPublicKey senderPublicKey)
        {
            using (Stream @in = PgpUtilities.GetDecoderStream(input))
            {
                PgpObjectFactory pgpFactory = new PgpObjectFactory(@in);
                // If the first object is not the encrypted data list (for example, a marker
                // packet), the next object is read and cast. The cast throws if that object is not
                // the list either.
                PgpEncryptedDataList enc = (pgpFactory.NextPgpObject() as PgpEncryptedDataList) ?? (PgpEncryptedDataList)pgpFactory.NextPgpObject();

                // This requires storage to hold a private key for one of the recipients. Cast
                // throws if any object in the list is not public-key encrypted data. Each
                // candidate key is extracted with the passphrase here, and the chosen one is
                // extracted again on the next step.
                PgpPublicKeyEncryptedData pbe = enc.GetEncryptedDataObjects().Cast<PgpPublicKeyEncryptedData>().FirstOrDefault(pk => pk != null && keyStorage.GetPrivateKey(pk.KeyId) != null);

                using (Stream clear = pbe.GetDataStream(keyStorage.GetPrivateKey(pbe.KeyId)))
                {
                    PgpObjectFactory plainFactory = new PgpObjectFactory(clear);
                    PgpCompressedData comData = plainFactory.NextPgpObject() as PgpCompressedData;

                    if (comData != null)
                    {
                        using (Stream compDataIn = comData.GetDataStream())
                        {
                            PgpObjectFactory pgpCompFactory = new PgpObjectFactory(compDataIn);
                            PgpObject pgpObject = pgpCompFactory.NextPgpObject();
                            PgpOnePassSignature onePassSignature = null;
                            // When the data is signed but no sender key is given, the header is
                            // skipped and the plaintext is written without verification. When a
                            // sender key is given but there is no signature, the method throws.
                            if (pgpObject is PgpOnePassSignatureList)
                            {
                                if (senderPublicKey != null)
                                {
                                    // Only the first one-pass signature in the list is verified.
                                    onePassSignature = ((PgpOnePassSignatureList)pgpObject)[0];
                                    onePassSignature.InitVerify(senderPublicKey);
                                }
                                pgpObject = pgpCompFactory.NextPgpObject();
                            }
                            else if (senderPublicKey != null)
                                throw new Exception("No signature found in the encrypted data stream");

                            PgpLiteralData plainText = (PgpLiteralData)pgpObject;

                            using (Stream plainTextStream = plainText.GetInputStream())
                            {
                                if (onePassSignature == null)
                                {
                                    // Without a signature to check, the plaintext is copied
                                    // straight across without hashing.
                                    Streams.PipeAll(plainTextStream, output);
                                }
                                else
                                {
                                    int ch = 0;
                                    byte[] buff = new byte[BufferSize];
                                    while ((ch = plainTextStream.Read(buff, 0, buff.Length)) > 0)
                                    {
                                        output.Write(buff, 0, ch);
                                        onePassSignature.Update(buff, 0, ch);
                                    }
                                }
                            }

                            if (onePassSignature != null)
                            {
                                // The signature list comes after the literal data, so it can only
                                // be read once all of the plaintext has been consumed.
                                PgpSignatureList signatureList = pgpCompFactory.NextPgpObject() as PgpSignatureList;
                                // By this point the plaintext has already been written to output,
                                // so a failed check leaves unverified bytes there.
                                if (signatureList == null || !onePassSignature.Verify(signatureList[0]))
                                    throw new Exception("Signature verification failed for the encrypted data stream");
                            }
                        }
                    }
                    else
                        throw new Exception("No compressed message found in the encrypted data stream");

                    // The integrity check runs only after the whole message has been read and
                    // written, so a failure also comes after the output holds the data.
                    if (pbe.IsIntegrityProtected() && !pbe.Verify())
                        throw new Exception("Integrity check failed for the encrypted data stream");
                }
            }
        }
    }
}
