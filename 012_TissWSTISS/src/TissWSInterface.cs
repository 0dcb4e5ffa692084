/*
 * Declares the COM-visible contract for the web-service class: an echo test, a member eligibility
 * check, and a raw TISS SOAP post.
 */
using System;
using System.Runtime.InteropServices;

namespace TissWS.TISS
{
    [ComVisible(true)]
    [Guid("9164C09F-C08F-4E59-8C0E-F81DBED211F9")]
    public interface TissWSInterface
    {
        string Teste(string Valor);

        bool VerificaMatriculaValidaDaldarenUberlancia(string Matricula, ref string NomePaciente, [Optional, DefaultParameterValue("")] ref string erro);

        string WebServiceTISS(string Url, string Xml);
    }    
}
