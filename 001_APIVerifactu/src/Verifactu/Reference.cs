// Service reference of the tax agency's invoice-register SOAP service (Verifactu), written in the
// form a generated reference takes, with the members VerifactuAPI uses. Element names and
// namespaces follow the SuministroLR, SuministroInformacion, ConsultaLR, RespuestaSuministro and
// RespuestaConsultaLR schemas. The two request roots carry no XmlRoot, so XmlSerializer writes them
// unprefixed and in no namespace, which is the text PeticionAEAT(string) and
// PeticionAEATConsulta(string) replace.
using System.ServiceModel;
using System.Xml.Serialization;

namespace APIVerifactu.Verifactu
{
    /// <summary>
    /// Every namespace below is Base plus a file name, so they all change together when Base
    /// changes. The schema namespaces are the XML namespaces that the attributes below put on types
    /// and message parts. Servicio is the namespace of the service contract.
    /// </summary>
    internal static class Ns
    {
        internal const string Base = "https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/";
        internal const string SuministroLR = Base + "SuministroLR.xsd";
        internal const string SuministroInformacion = Base + "SuministroInformacion.xsd";
        internal const string ConsultaLR = Base + "ConsultaLR.xsd";
        internal const string RespuestaSuministro = Base + "RespuestaSuministro.xsd";
        internal const string RespuestaConsultaLR = Base + "RespuestaConsultaLR.xsd";
        internal const string Servicio = Base + "SistemaFacturacion.wsdl";
    }

    [XmlType(AnonymousType = true, Namespace = Ns.SuministroLR)]
    public partial class RegFactuSistemaFacturacion
    {
        /// <summary>
        /// Order sets the element sequence that XmlSerializer writes and expects: Cabecera first,
        /// then the records. Once one serialized member of a class has an Order, XmlSerializer
        /// requires one on every serialized member of that class.
        /// </summary>
        [XmlElement(Order = 0)]
        public CabeceraType Cabecera { get; set; }

        /// <summary>
        /// Each array entry becomes a sibling RegistroFactura element directly under the root, with
        /// no wrapper element.
        /// </summary>
        [XmlElement("RegistroFactura", Order = 1)]
        public RegistroFacturaType[] RegistroFactura { get; set; }
    }

    [XmlType(Namespace = Ns.SuministroInformacion)]
    public partial class CabeceraType
    {
        [XmlElement(Order = 0)]
        public PersonaFisicaJuridicaESType ObligadoEmision { get; set; }
    }

    [XmlType(Namespace = Ns.SuministroInformacion)]
    public partial class PersonaFisicaJuridicaESType
    {
        [XmlElement(Order = 0)]
        public string NombreRazon { get; set; }

        [XmlElement(Order = 1)]
        public string NIF { get; set; }
    }

    [XmlType(Namespace = Ns.SuministroLR)]
    public partial class RegistroFacturaType
    {
        /// <summary>
        /// The value's runtime type chooses the element. Only RegistroFacturacionAltaType is
        /// mapped, and it is written as RegistroAlta in the SuministroInformacion namespace rather
        /// than in this class's SuministroLR namespace. A value of any other type cannot be
        /// serialized here.
        /// </summary>
        [XmlElement("RegistroAlta", typeof(RegistroFacturacionAltaType), Namespace = Ns.SuministroInformacion, Order = 0)]
        public object Item { get; set; }
    }

    [XmlType(Namespace = Ns.SuministroInformacion)]
    public partial class RegistroFacturacionAltaType
    {
        [XmlElement(Order = 0)]
        public IDFacturaExpedidaType IDFactura { get; set; }

        [XmlElement(Order = 1)]
        public string NombreRazonEmisor { get; set; }

        /// <summary>
        /// Written as a FacturasRectificadas wrapper holding one IDFacturaRectificada element per
        /// entry; a null array leaves the wrapper out.
        /// </summary>
        [XmlArray(Order = 2)]
        [XmlArrayItem("IDFacturaRectificada", IsNullable = false)]
        public IDFacturaARType[] FacturasRectificadas { get; set; }

        /// <summary>
        /// The runtime type of Encadenamiento.Item picks the element written: a string gives
        /// PrimerRegistro and an EncadenamientoFacturaAnteriorType gives RegistroAnterior.
        /// </summary>
        [XmlElement(Order = 3)]
        public RegistroFacturacionAltaTypeEncadenamiento Encadenamiento { get; set; }
    }

    [XmlType(Namespace = Ns.SuministroInformacion)]
    public partial class IDFacturaExpedidaType
    {
        [XmlElement(Order = 0)]
        public string IDEmisorFactura { get; set; }
    }

    [XmlType(Namespace = Ns.SuministroInformacion)]
    public partial class IDFacturaARType
    {
        [XmlElement(Order = 0)]
        public string IDEmisorFactura { get; set; }
    }

    [XmlType(AnonymousType = true, Namespace = Ns.SuministroInformacion)]
    public partial class RegistroFacturacionAltaTypeEncadenamiento
    {
        // Either "S" (first record of the chain) or the previous record.
        [XmlElement("PrimerRegistro", typeof(string), Order = 0)]
        [XmlElement("RegistroAnterior", typeof(EncadenamientoFacturaAnteriorType), Order = 0)]
        public object Item { get; set; }
    }

    [XmlType(Namespace = Ns.SuministroInformacion)]
    public partial class EncadenamientoFacturaAnteriorType
    {
        [XmlElement(Order = 0)]
        public string IDEmisorFactura { get; set; }
    }

    [XmlType(Namespace = Ns.ConsultaLR)]
    public partial class ConsultaFactuSistemaFacturacionType
    {
        [XmlElement(Order = 0)]
        public CabeceraConsultaSf Cabecera { get; set; }
    }

    [XmlType(Namespace = Ns.SuministroInformacion)]
    public partial class CabeceraConsultaSf
    {
        /// <summary>
        /// Same pattern as RegistroFacturaType.Item. ObligadoEmision is written only for an
        /// ObligadoEmisionConsultaType value, a separate type that has the same two fields as
        /// PersonaFisicaJuridicaESType.
        /// </summary>
        [XmlElement("ObligadoEmision", typeof(ObligadoEmisionConsultaType), Order = 0)]
        public object Item { get; set; }
    }

    [XmlType(Namespace = Ns.SuministroInformacion)]
    public partial class ObligadoEmisionConsultaType
    {
        [XmlElement(Order = 0)]
        public string NombreRazon { get; set; }

        [XmlElement(Order = 1)]
        public string NIF { get; set; }
    }

    [XmlType(Namespace = Ns.RespuestaSuministro)]
    public partial class RespuestaRegFactuSistemaFacturacionType
    {
        /// <summary>
        /// XmlSerializer skips reply elements that have no member here, so EstadoEnvio is the only
        /// value read from the response.
        /// </summary>
        [XmlElement(Order = 0)]
        public string EstadoEnvio { get; set; }
    }

    [XmlType(Namespace = Ns.RespuestaConsultaLR)]
    public partial class RespuestaConsultaFactuSistemaFacturacionType
    {
        /// <summary>
        /// As with EstadoEnvio, ResultadoConsulta is the only value read from the query reply.
        /// </summary>
        [XmlElement(Order = 0)]
        public string ResultadoConsulta { get; set; }
    }

    /// <summary>
    /// ConfigurationName is the contract name that an endpoint in configuration would use; the
    /// client below instead takes its binding and address in code.
    /// </summary>
    [ServiceContract(Namespace = Ns.Servicio, ConfigurationName = "Verifactu.sfPortTypeVerifactu")]
    public interface sfPortTypeVerifactu
    {
        /// <summary>
        /// An empty Action sends an empty SOAP action for both operations, and ReplyAction "*"
        /// accepts a reply with any action. SupportFaults makes SOAP faults readable with
        /// XmlSerializer as well.
        /// </summary>
        [OperationContract(Action = "", ReplyAction = "*")]
        [XmlSerializerFormat(SupportFaults = true)]
        RegFactuSistemaFacturacionResponse RegFactuSistemaFacturacion(RegFactuSistemaFacturacionRequest request);

        [OperationContract(Action = "", ReplyAction = "*")]
        [XmlSerializerFormat(SupportFaults = true)]
        ConsultaFactuSistemaFacturacionResponse ConsultaFactuSistemaFacturacion(ConsultaFactuSistemaFacturacionRequest request);
    }

    [MessageContract(IsWrapped = false)]
    public partial class RegFactuSistemaFacturacionRequest
    {
        /// <summary>
        /// With IsWrapped false the payload is the direct child of the SOAP Body, and its root
        /// element takes this namespace.
        /// </summary>
        [MessageBodyMember(Namespace = Ns.SuministroLR, Order = 0)]
        public RegFactuSistemaFacturacion RegFactuSistemaFacturacion;
    }

    [MessageContract(IsWrapped = false)]
    public partial class RegFactuSistemaFacturacionResponse
    {
        [MessageBodyMember(Namespace = Ns.RespuestaSuministro, Order = 0)]
        public RespuestaRegFactuSistemaFacturacionType RespuestaRegFactuSistemaFacturacion;
    }

    [MessageContract(IsWrapped = false)]
    public partial class ConsultaFactuSistemaFacturacionRequest
    {
        [MessageBodyMember(Namespace = Ns.ConsultaLR, Order = 0)]
        public ConsultaFactuSistemaFacturacionType ConsultaFactuSistemaFacturacion;
    }

    [MessageContract(IsWrapped = false)]
    public partial class ConsultaFactuSistemaFacturacionResponse
    {
        [MessageBodyMember(Namespace = Ns.RespuestaConsultaLR, Order = 0)]
        public RespuestaConsultaFactuSistemaFacturacionType RespuestaConsultaFactuSistemaFacturacion;
    }

    public partial class sfPortTypeVerifactuClient : ClientBase<sfPortTypeVerifactu>, sfPortTypeVerifactu
    {
        /// <summary>
        /// Takes the binding and address directly, so no endpoint configuration is read.
        /// </summary>
        public sfPortTypeVerifactuClient(System.ServiceModel.Channels.Binding binding, EndpointAddress remoteAddress)
            : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// This explicit implementation sends the message over the channel. It can only be reached
        /// through the interface, which is why the public overloads cast this before calling it.
        /// </summary>
        RegFactuSistemaFacturacionResponse sfPortTypeVerifactu.RegFactuSistemaFacturacion(RegFactuSistemaFacturacionRequest request)
        {
            return Channel.RegFactuSistemaFacturacion(request);
        }

        /// <summary>
        /// Wraps the payload in a request message, sends it, and returns only the response payload.
        /// </summary>
        public RespuestaRegFactuSistemaFacturacionType RegFactuSistemaFacturacion(RegFactuSistemaFacturacion RegFactuSistemaFacturacion)
        {
            var request = new RegFactuSistemaFacturacionRequest { RegFactuSistemaFacturacion = RegFactuSistemaFacturacion };
            return ((sfPortTypeVerifactu)this).RegFactuSistemaFacturacion(request).RespuestaRegFactuSistemaFacturacion;
        }

        ConsultaFactuSistemaFacturacionResponse sfPortTypeVerifactu.ConsultaFactuSistemaFacturacion(ConsultaFactuSistemaFacturacionRequest request)
        {
            return Channel.ConsultaFactuSistemaFacturacion(request);
        }

        /// <summary>
        /// Same wrap, send and unwrap as RegFactuSistemaFacturacion, applied to the query
        /// operation.
        /// </summary>
        public RespuestaConsultaFactuSistemaFacturacionType ConsultaFactuSistemaFacturacion(ConsultaFactuSistemaFacturacionType ConsultaFactuSistemaFacturacion)
        {
            var request = new ConsultaFactuSistemaFacturacionRequest { ConsultaFactuSistemaFacturacion = ConsultaFactuSistemaFacturacion };
            return ((sfPortTypeVerifactu)this).ConsultaFactuSistemaFacturacion(request).RespuestaConsultaFactuSistemaFacturacion;
        }
    }
}
