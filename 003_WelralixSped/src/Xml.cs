using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Welralix.Sped
{
    /// <summary>
    /// Converts between serialized objects, XmlDocument and XDocument, signs documents and checks
    /// them against schemas.
    /// </summary>
    public class Xml
    {
        ///<summary>
        ///Metodo retorna um obj do tipo XmlSerializerNamespaces baseado em atributos de um objeto informado
        ///</summary>
        private static XmlSerializerNamespaces GetSerializerNamespace(object obj)
        {
            XmlTypeAttribute attrType;

            attrType = (XmlTypeAttribute)Attribute.GetCustomAttribute(obj.GetType(), typeof(XmlTypeAttribute));

            XmlSerializerNamespaces namespaces = new XmlSerializerNamespaces();
            // Maps the empty prefix to the type's XmlType namespace so elements are written
            // without a prefix; with no attribute the namespace is null.
            namespaces.Add("", attrType?.Namespace);

            return namespaces;
        }

        ///<summary>
        ///Metodo de serializar um objeto e retornar um XDocument (Linq)
        ///</summary>
        public static XDocument SerializeToXDoc(object obj)
        {
            XmlSerializerNamespaces namespaces;
            XDocument document;

            namespaces = GetSerializerNamespace(obj);
            document = new XDocument();

            using (var writer = document.CreateWriter())
            {
                var serializer = new XmlSerializer(obj.GetType());
                serializer.Serialize(writer, obj, namespaces);
            }

            return document;
        }

        ///<summary>
        ///Metodo para deserializar um XNode (Por exemplo: XElement ou XDocument do LINQ) para um objeto
        ///</summary>
        public static T DeserializeFromXNode<T>(XNode xNode)
        {
            using (var xmlReader = xNode.CreateReader())
            {
                var serializer = new XmlSerializer(typeof(T));
                return (T)serializer.Deserialize(xmlReader);
            }
        }

        //Metodo para criar um XML Writer Settings
        private static XmlWriterSettings GetWriterSettings(bool formatXmlFile)
        {
            XmlWriterSettings settings = new XmlWriterSettings();

            if (formatXmlFile)
            {
                settings.Indent = true;
            }
            else
            {
                settings.Indent = false;
                // With indentation off, newline characters are also cleared so the saved file
                // stays on one line.
                settings.NewLineChars = string.Empty;
            }

            return settings;
        }

        ///<summary>
        ///Metodo para salvar um XDocument (linq) no caminho do arquivo informado
        ///</summary>
        public static void SaveXDocToFile(XDocument xDoc, string outputFileName, bool formatXmlFile = false)
        {
            var settings = GetWriterSettings(formatXmlFile);

            using (XmlWriter writer = XmlWriter.Create(outputFileName, settings))
            {
                xDoc.Save(writer);
            }
        }

        ///<summary>
        ///Metodo para salvar um Xml Document (padrão) no caminho do arquivo informado
        ///</summary>
        public static void SaveXmlDocToFile(XmlDocument xmlDoc, string outputFileName, bool formatXmlFile = false)
        {
            var settings = GetWriterSettings(formatXmlFile);

            using (XmlWriter writer = XmlWriter.Create(outputFileName, settings))
            {
                xmlDoc.Save(writer);
            }
        }

        ///<summary>
        ///Metodo para retornar um XDocument (linq) a partir de um Xml Document (padrão) preservando namespaces e prefixos
        ///</summary>
        public static XDocument XmlDocToXDoc(XmlDocument xmlDoc)
        {
            return XmlDocToXDoc(xmlDoc, LoadOptions.None);
        }

        ///<summary>
        ///Metodo para retornar um XDocument (linq) a partir de um Xml Document (padrão) preservando namespaces e prefixos (pode ser informado as opções do LINQ)
        ///</summary>
        public static XDocument XmlDocToXDoc(XmlDocument xmlDoc, LoadOptions options)
        {
            using (var nodeReader = new XmlNodeReader(xmlDoc))
                return XDocument.Load(nodeReader, options);
        }

        ///<summary>
        ///Metodo para retornar um XmlDocument (padrão) a partir de um XDocument (linq) preservando namespaces e prefixos
        ///</summary>
        public static XmlDocument XDocToXmlDoc(XDocument xDoc)
        {
            XmlDocument xmlDoc = new XmlDocument();
            using (var xReader = xDoc.CreateReader())
            {
                xmlDoc.Load(xReader);
            }

            return xmlDoc;
        }

        ///<summary>
        ///Metodo de serializar um objeto e retornar um XmlDocument (padrão)
        ///</summary>
        public static XmlDocument SerializeToXmlDoc(object obj)
        {
            XmlSerializerNamespaces namespaces;
            XmlDocument document;

            namespaces = GetSerializerNamespace(obj);
            document = new XmlDocument();
            // Serializing through the navigator writes straight into the empty document, so it
            // gets no XML declaration from the writer.
            using (XmlWriter writer = document.CreateNavigator().AppendChild())
            {
                var serializer = new XmlSerializer(obj.GetType());
                serializer.Serialize(writer, obj, namespaces);
            }
            return document;
        }

        ///<summary>
        ///Metodo para serializar um objeto e retornar um XmlDocument (padrão) e assinar o XML com o certificado informado
        ///</summary>
        public static XmlDocument SerializeToXmlDocAndSign(object obj, X509Certificate2 certificate)
        {
            XmlDocument xmlDoc;

            xmlDoc = SerializeToXmlDoc(obj);
            SignXmlDoc(xmlDoc, certificate);

            return xmlDoc;
        }

        ///<summary>
        ///Metodo para deserializar um XmlNode para um objeto
        ///</summary>
        public static T DeserializeFromXmlNode<T>(XmlNode xmlNode)
        {
            using (var r = new XmlNodeReader(xmlNode))
            {
                var serializer = new XmlSerializer(typeof(T));
                return (T)serializer.Deserialize(r);
            }
        }

        //Metodo que vai assinar o XmlDoc com o certificado informado pelo parâmetro
        private static void SignXmlDoc(XmlDocument xmlDoc, X509Certificate2 certificate)
        {
            //Using SHA256 (this algo is mandatory for eSocial webservices)
            SignedXml signedXml = new SignedXml(xmlDoc);
            signedXml.SigningKey = certificate.GetRSAPrivateKey();
            signedXml.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA256Url;

            Reference reference = new Reference();
            // An empty URI references the whole document, so the signature covers the root element
            // and all its content.
            reference.Uri = string.Empty;
            // The enveloped transform leaves the Signature element out of the digest; without it
            // the appended signature would change the hash it covers.
            reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
            reference.AddTransform(new XmlDsigC14NTransform());
            reference.DigestMethod = SignedXml.XmlDsigSHA256Url;

            signedXml.AddReference(reference);

            signedXml.KeyInfo = new KeyInfo();
            signedXml.KeyInfo.AddClause(new KeyInfoX509Data(certificate));

            // The signature must be computed before the element is appended, because the appended
            // element is part of the document being digested.
            signedXml.ComputeSignature();

            XmlElement xmlDigitalSignature = signedXml.GetXml();
            // ImportNode is needed because the signature element is owned by another document and
            // cannot be appended directly.
            xmlDoc.DocumentElement.AppendChild(xmlDoc.ImportNode(xmlDigitalSignature, true));
            // Removing a leading declaration after signing does not change the digest, since
            // canonicalization drops it.
            if (xmlDoc.FirstChild is XmlDeclaration)
            {
                xmlDoc.RemoveChild(xmlDoc.FirstChild);
            }
        }

        ///<summary>
        ///Metodo para checar se um arquivo XML está valido para o arquivo XSD informado
        ///</summary>
        public static bool IsValidXmlSchema(string xmlFilePath, string xsdFilePath)
        {
            XDocument xDoc = XDocument.Load(xmlFilePath);
            XmlSchemaSet schemas = new XmlSchemaSet();

            // A null target namespace takes the namespace declared in the schema file.
            schemas.Add(null, xsdFilePath);           

            bool result = true;
            // Any error or warning raised through the handler marks the document invalid;
            // validation continues so one call collects every event.
            xDoc.Validate(schemas, (sender, e) =>
            {
                result = false;
            });

            return result;
        }

        ///<summary>
        ///Metodo para checar se uma string pode invalida em um arquivo Xml (Ex: Caracteres especiais como < e >)
        ///</summary>
        public static bool IsValidXmlString(string text)
        {
            try
            {
                // Throws on the first character that is not allowed in XML, which the catch turns
                // into false.
                XmlConvert.VerifyXmlChars(text);
                return true;
            }
            catch
            {
                return false;
            }
        }

        ///<summary>
        ///Metodo para converter uma string que pode invalida em um arquivo Xml para uma que está valida (Ex: Caracteres especiais como < e >)
        ///</summary>
        public static string ShowInvalidXmlChars(string text)
        {
            // Invalid name characters are escaped as _xHHHH_ sequences, so the result can differ
            // in length from the input.
            return XmlConvert.EncodeName(text);
        }
    }
}
