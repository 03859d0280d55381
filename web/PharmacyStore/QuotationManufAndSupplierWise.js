// The quotation page's own script: search as you type, the entry row's computed boxes, Print, Close and the Alt keys.
(function ($) {
    var lookupCount = 0;

    // The entry row's control of that name (the item grid's footer; its ids carry the repeater's prefix).
    function entry(name) {
        var prefix = $('input[id$=_txtItemName]').attr('id').replace('txtItemName', '');
        return $('#' + prefix + name);
    }

    function number(box) {
        return parseFloat(box.val()) || 0;
    }

    function rateDecimals() {
        return parseInt($('#HidRateRound').val(), 10) || 0;
    }

    function hideList() {
        $('#divAutoList').hide();
    }

    function showList(box, html) {
        var list = $('#divAutoList');
        if (list.length === 0) {
            list = $('<div id="divAutoList" class="AutoExtender" style="position:absolute;"></div>').appendTo('body');
        }
        var place = box.offset();
        list.html(html).css({ top: place.top + box.outerHeight(), left: place.left }).show();
    }

    function lookUp(box, type) {
        var filter = $.trim(box.val());
        var ask = ++lookupCount;
        if (filter.length === 0) {
            hideList();
            return;
        }
        var supCode = '';
        if ($('#HidSupplierBasedItem').val() === 'Y' && $('#RadSupplierWise').is(':checked')) {
            supCode = $('#hidSupplier').val();
        }
        PageMethods.LoadAjax({ Type: type, sFilter: filter, SupCode: supCode, CtrlId: box.attr('id') }, function (html) {
            if (ask === lookupCount) {
                showList(box, html);
            }
        });
    }

    // amount = rate x quantity; the discount is on the amount; the tax is on the purchase (less the discount) or on the MRP,
    // and on the free quantity too where the tax says so; value = amount + tax - discount; unit rate = value / quantity.
    function compute() {
        var qty = number(entry('txtQuantity')), free = number(entry('txtFreeQty')), rate = number(entry('txtRate')), mrp = number(entry('txtMRP'));
        var purPer = number(entry('hidTaxPurPercent')), mrpPer = number(entry('hidTaxMrpPercent')), disPer = number(entry('txtDiscPercent'));
        var amount = rate * qty;
        var discount = amount * disPer / 100;
        var tax = purPer > 0 ? (amount - discount) * purPer / 100 : mrp * qty * mrpPer / 100;
        if (entry('hidFreeQtyTax').val() === 'Y') {
            tax += purPer > 0 ? rate * free * purPer / 100 : mrp * free * mrpPer / 100;
        }
        var value = amount + tax - discount;
        var decimals = rateDecimals();
        entry('txtTaxAmount').val(tax.toFixed(decimals));
        entry('txtDiscountAmount').val(discount.toFixed(decimals));
        entry('txtValue').val(value.toFixed(decimals));
        entry('txtunitrate').val((qty > 0 ? value / qty : 0).toFixed(decimals));
    }

    window.InsertManufacturer = function (name, code) {
        $('#txtManufacturer').val(name);
        $('#HidManufacturer').val(code);
        hideList();
    };

    window.InsertSupplier = function (name, code) {
        $('#txtSupplier').val(name);
        $('#hidSupplier').val(code);
        hideList();
    };

    window.SelectMedicine = function (desc, itCode, itAlias, mccAlias, mcCode, qoh, purType, lpRate, originalMrp, uncAlias, unCode, mfcDesc,
                                      freType, stockable, batchRequired, mrpType, purType2, freType2, mrp, lastRate, mfcAlias, mfCode, strength) {
        var decimals = rateDecimals();
        entry('txtItemName').val(desc);
        entry('hidItemName').val(desc);
        entry('hidItemCode').val(decodeURIComponent(itCode.replace(/\+/g, ' ')));
        entry('txtmanufacturer').val(mfcAlias);
        entry('hidManufName').val(mfcAlias);
        entry('hidmanufCode').val(mfCode);
        entry('txtRate').val((parseFloat(lastRate) || 0).toFixed(decimals));
        entry('txtMRP').val((parseFloat(mrp) || 0).toFixed(decimals));
        entry('txtStrength').val(strength);
        hideList();
        compute();
        entry('txtQuantity').focus();
    };

    window.InsertTaxes = function (desc, code, ctrlId, purPer, mrpPer, freeQtyTax, salPer) {
        $('#' + ctrlId).val(desc);
        entry('hidTaxName').val(desc);
        entry('hidTaxid').val(code);
        entry('hidTaxPurPercent').val($('#hidTaxBasedOn').val() === 'M' ? 0 : purPer);
        entry('hidTaxMrpPercent').val(mrpPer);
        entry('hidFreeQtyTax').val(freeQtyTax);
        hideList();
        compute();
    };

    // The search list scrolls above the fixed button bar.
    window.setDivViewHeight = function () {
        var view = $('#DivView');
        if (view.length > 0) {
            view.css({ 'max-height': $(window).height() - view.offset().top - $('#divFooterTools').outerHeight() - 10, overflow: 'auto' });
        }
    };

    function press(id) {
        var button = document.getElementById(id);
        if (button && !button.disabled) {
            button.click();
        }
    }

    // Delegated handlers keep working after every UpdatePanel refresh.
    $(document).on('keyup', '#txtManufacturer', function () { lookUp($(this), 'Manufacturer'); })
        .on('keyup', '#txtSupplier', function () { lookUp($(this), 'Supplier'); })
        .on('keyup', 'input[id$=_txtItemName]', function () { lookUp($(this), 'ItemName'); })
        .on('keyup', 'input[id$=_txtTax]', function () { lookUp($(this), 'Taxes'); })
        .on('keyup change', 'input[id$=_txtQuantity], input[id$=_txtFreeQty], input[id$=_txtRate], input[id$=_txtMRP], input[id$=_txtDiscPercent]', compute)
        .on('click', '#BTNprint', function () { if (!this.disabled) { window.print(); } })
        .on('click', '#CloseButton', function () { window.close(); })
        .on('click', function (e) { if ($(e.target).closest('#divAutoList').length === 0) { hideList(); } })
        .on('keydown', function (e) {
            var keys = { P: 'BTNprint', S: 'btnSave', C: 'CloseButton' };
            var id = keys[String.fromCharCode(e.which).toUpperCase()];
            if (e.altKey && id) {
                e.preventDefault();
                press(id);
            }
        });
})(jQuery);
