// Funciones de cliente que llaman los controles de la aplicación.

// Filtra una tecla de una caja numérica: dígitos, el separador decimal (salvo con p_bol_entero)
// y el signo menos (solo con p_bol_negativo). Devuelve false para descartar la tecla.
function pulsaNumero(p_evt, p_str_id, p_bol_negativo, p_bol_entero, p_str_separador) {
    p_evt = p_evt || window.event;
    var l_int_codigo = p_evt.charCode || p_evt.keyCode || p_evt.which;
    if (!l_int_codigo || l_int_codigo < 32) return true;
    var l_str_tecla = String.fromCharCode(l_int_codigo);
    var l_obj_caja = document.getElementById(p_str_id);
    var l_str_valor = l_obj_caja ? l_obj_caja.value : '';
    p_str_separador = p_str_separador || ',';
    if (l_str_tecla >= '0' && l_str_tecla <= '9') return true;
    if (p_bol_negativo && l_str_tecla == '-' && l_str_valor.indexOf('-') < 0) return true;
    if (!p_bol_entero && l_str_tecla == p_str_separador && l_str_valor.indexOf(p_str_separador) < 0) return true;
    if (p_evt.preventDefault) p_evt.preventDefault();
    return false;
}

// Número de una caja con coma decimal (0 si está vacía).
function f_dbl_numero(p_str_id) {
    var l_obj_caja = document.getElementById(p_str_id);
    var l_dbl_valor = parseFloat(((l_obj_caja && l_obj_caja.value) || '').replace(/\./g, '').replace(',', '.'));
    return isNaN(l_dbl_valor) ? 0 : l_dbl_valor;
}

// Saldo = cantidad incluida - cantidad consumida, escrito en la caja del saldo.
function calcularSaldo(p_str_idCantidad, p_str_idConsumida, p_str_idSaldo) {
    var l_obj_saldo = document.getElementById(p_str_idSaldo);
    if (l_obj_saldo) l_obj_saldo.value = String(f_dbl_numero(p_str_idCantidad) - f_dbl_numero(p_str_idConsumida)).replace('.', ',');
}

// Muestra la tabla dada si la opción está marcada; si no, la oculta.
function validar_proyeccion(p_bol_marcado, p_obj_tabla) {
    if (p_obj_tabla) p_obj_tabla.style.display = p_bol_marcado ? '' : 'none';
}

// Copia el valor dado en la caja de texto del promedio.
function establecerPromedio(p_str_idCaja, p_str_valor) {
    var l_obj_caja = document.getElementById(p_str_idCaja);
    if (l_obj_caja) l_obj_caja.value = p_str_valor;
}

// Muestra el bocadillo con el texto (html) dado junto al elemento del evento.
function s_mostrarBocadillo(p_evt, p_str_html) {
    var l_obj_bocadillo = document.querySelector('div.bocadillo');
    if (!l_obj_bocadillo) return;
    p_evt = p_evt || window.event;
    var l_obj_origen = p_evt.target || p_evt.srcElement;
    var l_obj_caja = l_obj_origen.getBoundingClientRect();
    l_obj_bocadillo.innerHTML = p_str_html;
    l_obj_bocadillo.style.left = (l_obj_caja.left + window.pageXOffset) + 'px';
    l_obj_bocadillo.style.top = (l_obj_caja.bottom + window.pageYOffset + 2) + 'px';
    l_obj_bocadillo.style.display = 'block';
    if (p_evt.stopPropagation) p_evt.stopPropagation();
}

// Oculta los bocadillos.
function ocultar_bocadillo() {
    var l_obj_bocadillos = document.querySelectorAll('div.bocadillo');
    for (var i = 0; i < l_obj_bocadillos.length; i++) l_obj_bocadillos[i].style.display = 'none';
}

// Abre en una ventana nueva el formulario dado (forms/<prefijo>/<formulario>.aspx) en el modo dado;
// p_str_consulta lleva el resto de la dirección ("&id=5").
function popup_ventanaNuevo(p_str_formulario, p_str_modo, p_int_ancho, p_int_alto, p_str_consulta) {
    var l_str_url = '../../forms/' + p_str_formulario.split('_')[0] + '/' + p_str_formulario + '.aspx?modo=' + p_str_modo + (p_str_consulta || '');
    window.open(l_str_url, p_str_formulario, 'width=' + (p_int_ancho || 900) + ',height=' + (p_int_alto || 600) + ',resizable=yes,scrollbars=yes');
}

// Enciende o apaga en el cliente un validador (el script de validación de Mono no trae ValidatorEnable).
function ValidatorEnable(p_obj_validador, p_bol_encender) {
    if (!p_obj_validador) return;
    p_obj_validador._enabled = !!p_bol_encender;
    p_obj_validador.enabled = p_bol_encender ? 'True' : 'False';
}
